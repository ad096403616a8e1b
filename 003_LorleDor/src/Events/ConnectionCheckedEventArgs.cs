namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the ConnectionChecked event.
    /// </summary>
    public delegate void ConnectionCheckedEventHandler(object sender, ConnectionCheckedEventArgs e);
}
