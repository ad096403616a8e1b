namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the ErrorThrown event.
    /// </summary>
    public delegate void ErrorThrownEventHandler(object sender, ErrorThrownEventArgs e);
}
