namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the DetailsUpdated event.
    /// </summary>
    public delegate void DetailsUpdatedEventHandler(object sender, DetailsUpdatedEventArgs e);
}
