using System.Collections.Generic;

namespace LorleDor.Exceptions
{
    /// <summary>
    /// List of identifiable exception codes
    /// </summary>
    public enum ExceptionCodes
    {
        // Gateway Errors - 1000-1000
        /// <summary>
        /// Message server was not found.
        /// </summary>
        MessagingServerNotFound = 1000,

        // Message Controller Errors - 1001-1999
        /// <summary>
        /// Login error.
        /// </summary>
        LoginError = 1001,
        /// <summary>
        /// The phone number is empty or invalid.
        /// </summary>
        PhoneNumberError = 1002,
        /// <summary>
        /// The message is empty.
        /// </summary>
        EmptyMessage = 1003,
        /// <summary>
        /// The message is too long.
        /// </summary>
        MessageTooLong = 1004,
        /// <summary>
        /// The new password is empty.
        /// </summary>
        NoNewPassword = 1006,
        /// <summary>
        /// No sender name value.
        /// </summary>
        NoSenderName = 1007,
        /// <summary>
        /// The message request id is invalid.
        /// </summary>
        InvalidMessageId = 1008,
        /// <summary>
        /// The file where the reply will be saved is not specified.
        /// </summary>
        NoReplyFile = 1009,
        /// <summary>
        /// The batch is already full.
        /// </summary>
        BatchFull = 1010,
        /// <summary>
        /// The server has already sent reply message to the client.
        /// </summary>
        CheckReplyDenied = 1011,

        // Communication Errors - 2000-2999

        /// <summary>
        ///  Library was not found.
        /// </summary>
        LibraryNotFound = 2000,
        /// <summary>
        /// Internet connection error. 
        /// </summary>
        InternetError = 2001,
        /// <summary>
        /// Server returned unexpected response.
        /// </summary>
        InvalidResponse = 2002,
        /// <summary>
        /// Timeout sending messages.
        /// </summary>
        SendTimeOut = 2003,
        /// <summary>
        /// Server is down.
        /// </summary>
        ServerDown = 2004,
        /// <summary>
        /// No internet connection.
        /// </summary>
        NoInternet = 2005,

        // Server Errors - 3000-3999

        /// <summary>
        /// Invalid username or password.
        /// </summary>
        InvalidUserPass = 3000,
        /// <summary>
        /// Insufficient daily credit.
        /// </summary>
        InsufficientDailyCredit = 3001,
        /// <summary>
        /// Insufficient credit.
        /// </summary>
        InsufficientCredit = 3002,

        // Other Error - 9999
        /// <summary>
        /// Unknown exception.
        /// </summary>
        UnrecognizedError = 9999
    }
}
