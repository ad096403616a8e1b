namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Event handler to indicate error during synchronisation
    /// </summary>
    /// <param name="sender">Sender of the event</param>
    /// <param name="e">Event Parameters</param>
    internal delegate void ASyncErrorEventHandler(object sender, ASyncErrorEventArgs e);
}
