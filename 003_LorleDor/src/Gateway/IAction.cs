namespace LorleDor.Gateway
{
    /// <summary>
    /// Predefined web request actions.
    /// </summary>
    public enum ActionTypes
    {
        /// <summary>
        /// NotSpecified is 0, the default, so an unset action type reads as NotSpecified. Later
        /// members number on from 1, so inserting one renumbers all after it.
        /// </summary>
        NotSpecified = 0,
        /// <summary>
        /// Change password action.
        /// </summary>
        ChangePassword,
        /// <summary>
        /// Check connection action.
        /// </summary>
        CheckConnection,
        /// <summary>
        /// Check credit action.
        /// </summary>
        CheckCredit,
        /// <summary>
        /// Check replies action.
        /// </summary>
        CheckReplies,
        /// <summary>
        /// Confirm replies action.
        /// </summary>
        ConfirmReplies,
        /// <summary>
        /// Send messages action.
        /// </summary>
        SendMessages,
        /// <summary>
        /// Update details action.
        /// </summary>
        UpdateDetails,
        /// <summary>
        /// Waiting for a response.
        /// </summary>
        Waiting,
        /// <summary>
        /// Http Get request
        /// </summary>
        HttpGet
    }

    /// <summary>
    /// An internal interface for web request actions.
    /// </summary>
    internal interface IAction
    {
        ActionTypes ActionType { get;}
    }
}
