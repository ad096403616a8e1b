namespace LorleDor.Events
{
    /// <summary>
    /// A delegate to handle account's RepliesConfirmed events.
    /// </summary>
    public delegate void RepliesConfirmedEventHandler(object sender, RepliesConfirmedEventArgs e);
}
