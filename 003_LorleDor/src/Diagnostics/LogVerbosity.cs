namespace LorleDor.Diagnostics
{
    /// <summary>
    /// Describes the level of detail to be logged in any log operations.
    /// </summary>
    public enum LogVerbosity
    {
        /// <summary>
        /// No logging is performed. All messages will be ignored.
        /// </summary>
        None = 0,
        /// <summary>
        /// Minimal logging using only high importance messages.
        /// </summary>
        Minimal = 1,
        /// <summary>
        /// Medium logging level using High and Medium importance Messages.
        /// </summary>
        Medium = 2,
        /// <summary>
        /// Maximum amount of logging, for high, medium and low importance messages.
        /// </summary>
        Maximum = 3
    }
}
