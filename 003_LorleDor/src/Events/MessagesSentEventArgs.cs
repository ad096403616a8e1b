namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the MessagesSent event
    /// </summary>
    public delegate void MessagesSentEventHandler(object sender, MessagesSentEventArgs e);
}
