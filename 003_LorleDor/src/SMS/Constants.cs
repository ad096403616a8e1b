namespace LorleDor.SMS
{
    /// <summary>
    /// Holds constant values used in SMS functions.
    /// All of these values are N/A to other kinds of message.
    /// </summary>
    public static class Constants
    {
        public const int SMSMessageLength = 160;
        /// <summary>
        /// A first part allows 152 characters and later parts 155, both under the 160
        /// single-message limit.
        /// </summary>
        public const int SMSBreakMessageFirst = 152;
        public const int SMSBreakMessageNext = 155;

        public const int SMSBrokenMessageDelay = 20;

        public const int NokiaBreakMessageFirst = 146;
        public const int NokiaBreakMessageNext = 153;
    }
}
