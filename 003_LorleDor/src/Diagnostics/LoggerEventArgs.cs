using System;

namespace LorleDor.Diagnostics
{
    /// <summary>
    /// Delegate handler for Logger's LogUpdated event.
    /// </summary>
    public delegate void LoggerEventHandler(object sender, LoggerEventArgs e);
}
