namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the CreditChecked event.
    /// </summary>
    public delegate void CreditCheckedEventHandler(object sender, CreditCheckedEventArgs e);
}
