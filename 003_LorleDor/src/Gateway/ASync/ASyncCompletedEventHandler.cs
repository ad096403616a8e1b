namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Event handler for the Sync Complete Event
    /// </summary>
    /// <param name="sender">Sender of the Event</param>
    /// <param name="e">Event Parameters</param>
    internal delegate void ASyncCompletedEventHandler(object sender, ASyncCompletedEventArgs e);
}
