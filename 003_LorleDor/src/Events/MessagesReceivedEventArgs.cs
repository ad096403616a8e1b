namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the MessagesReceived event.
    /// </summary>
    public delegate void MessagesReceivedEventHandler(object sender, MessagesReceivedEventArgs e);
}
