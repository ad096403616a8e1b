namespace LorleDor.Common
{
    /// <summary>
    /// Enumeration of possible message delivery status.
    /// </summary>
    public enum MessageDeliveryStatus
    {
        /// <summary>
        /// Default - Not initialized.
        /// </summary>
        Unknown = -1,
        /// <summary>
        /// No status
        /// </summary>
        None = 0,
        /// <summary>
        /// Phones sets to Pending when message sent.
        /// Message is not on queue.
        /// </summary>
        Pending,
        /// <summary>
        /// Delivered = 2 - Phone Set to Delivered when delivered
        /// </summary>
        Delivered,
        /// <summary>
        /// Failed = 3  - Phone Set to Failed when message failed.
        /// </summary>
        Failed,
        /// <summary>
        /// Message is on queue, to be sent on a scheduled day.
        /// </summary>
        Scheduled
    }

}
