namespace LorleDor.Schedule
{
    /// <summary>
    /// Describes the sequence parameter in Schedule methods (First, Second, Third, etc).
    /// </summary>
    public enum DaySequence
    {
        /// <summary>
        /// First week of the Month.
        /// </summary>
        First = 1,
        /// <summary>
        /// Second week of the Month.
        /// </summary>
        Second = 2,
        /// <summary>
        /// Third week of the Month.
        /// </summary>
        Third = 3,
        /// <summary>
        /// Fourth week of the Month.
        /// </summary>
        Fourth = 4,
        /// <summary>
        /// Fifth week of the Month.
        /// </summary>
        Fifth = 5,
    }

}
