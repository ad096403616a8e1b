namespace LorleDor.Common
{
    /// <summary>
    /// Enumeration of possible sending status of a message.
    /// </summary>
    public enum MessageSendingStatus
    {
        /// <summary>
        /// Not initialized.
        /// </summary>
        Unknown = -1,
        /// <summary>
        /// Message has not been added to the queue yet.
        /// </summary>
        NewMessage = 0,
        /// <summary>
        /// Message has been added to the client queue.
        /// </summary>
        InQueue = 1,
        /// <summary>
        /// Message has been batched and is ready for sending.
        /// </summary>
        InBatch = 2,
        /// <summary>
        /// Message has been sent to server. Reply is not yet checked.
        /// </summary>
        Sent = 3
    }

}
