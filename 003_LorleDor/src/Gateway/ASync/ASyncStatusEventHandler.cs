namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Event handler to indicate the current status during syncronisation
    /// </summary>
    /// <param name="sender">Sender of the event</param>
    /// <param name="e">Event Parameters</param>
    internal delegate void ASyncStatusEventHandler(object sender, ASyncStatusEventArgs e);
}
