using LorleDor.Common;

namespace LorleDor.Events
{
    /// <summary>
    /// Represents the method that handles the MessagingStatus event.
    /// </summary>
    public delegate void MessagingStatusEventHandler(object sender, MessagingStatusEventArgs e);
}
