using System;
using LorleDor.Gateway;

namespace LorleDor.Exceptions
{
    #region MessagingException
    /// <summary>
    /// Defines the abstract class from which all LorleDor Messaging exceptions are derived
    /// </summary>
    public abstract class MessagingException : ApplicationException
    {
        private bool _cancel = false;
        private ActionTypes _actionType = ActionTypes.NotSpecified;

        /// <summary>
        /// The code travels in HResult, and Code casts it back. ExceptionCodes must keep int as its
        /// underlying type, or the (int) unbox throws InvalidCastException.
        /// </summary>
        public MessagingException(string Message, ExceptionCodes Code) : base(Message)
        {
            this.HResult = (int) System.Enum.ToObject(typeof(ExceptionCodes), Code);
        }

        /// <summary>
        /// Use this overload to record which action failed. The other overload leaves ActionType as
        /// NotSpecified.
        /// </summary>
        public MessagingException(string Message, ActionTypes action, ExceptionCodes Code) : base(Message)
        {
            this.HResult = (int)System.Enum.ToObject(typeof(ExceptionCodes), Code);
            this._actionType = action;
        }

        public ExceptionCodes Code
        {
            get { return (ExceptionCodes) this.HResult; }
        }

        /// <summary>
        /// Specifies wether the exception is an exception that should cause the current process to return with an error,
        /// no retry attempts made. This is usually used on exceptions that are caused by a user input error
        /// </summary>
        internal bool Cancel
        {
            get { return _cancel; }
            set { _cancel = value; }
        }

        /// <summary>
        /// The Action that caused this Error
        /// </summary>
        public ActionTypes ActionType
        {
            get { return _actionType; }
            set { _actionType = value; }
        }
    }

    #endregion
    #region MessagingServerNotFoundException
    /// <summary>
    /// Exception thrown when the url of the LorleDor messaging server is not defined
    /// </summary>
    public class MessagingServerNotFoundException : MessagingException
    {
        /// <summary>
        /// Cancel stays false, so a bad server list is still open to retry.
        /// </summary>
        public MessagingServerNotFoundException()
            : base("The list of messaging servers is invalid", ExceptionCodes.MessagingServerNotFound)
        { }
        public MessagingServerNotFoundException(string Message)
            : base(Message, ExceptionCodes.MessagingServerNotFound)
        { }    
    }
    #endregion

    #region LoginErrorException
    /// <summary>
    /// Exception thrown when no Username or Password are defined
    /// </summary>
    public class LoginErrorException : MessagingException
    {
        /// <summary>
        /// Both constructors set Cancel, so a login error is never retried.
        /// </summary>
        public LoginErrorException()
            : base("A blank Username or Password was supplied", ExceptionCodes.LoginError)
        { Cancel = true; }
        public LoginErrorException(string Message)
            : base(Message, ExceptionCodes.LoginError)
        { Cancel = true; }   
    }
    #endregion 

    #region PhoneNumberErrorException
    /// <summary>
    /// Exception thrown when no properly formatted phone number is supplied
    /// </summary>
    public class PhoneNumberErrorException : MessagingException
    {
        /// <summary>
        /// Cancel stays false for phone number errors.
        /// </summary>
        public PhoneNumberErrorException()
            : base("Invalid phone number supplied", ExceptionCodes.PhoneNumberError)
        { }
        public PhoneNumberErrorException(string Message)
            : base(Message, ExceptionCodes.PhoneNumberError)
        { }   
    }
    #endregion
    #region EmptyMessageException
    /// <summary>
    /// Exception thrown when no message was supplied
    /// </summary>
    public class EmptyMessageException : MessagingException
    {
        /// <summary>
        /// Cancel stays false for empty messages.
        /// </summary>
        public EmptyMessageException()
            : base("Empty message text. Cannot send a message that does not contain any text.", ExceptionCodes.EmptyMessage)
        { }
        public EmptyMessageException(string Message)
            : base(Message, ExceptionCodes.EmptyMessage)
        { }    
    }
    #endregion

    #region MessageTooLongException
    /// <summary>
    /// Exception thrown when the supplied message exceeds 160 characters in length
    /// </summary>
    public class MessageTooLongException : MessagingException
    {
        /// <summary>
        /// Cancel stays false. No length limit is checked in this class; the limit comes from
        /// whoever throws it.
        /// </summary>
        public MessageTooLongException()
            : base("Message provided is too long", ExceptionCodes.MessageTooLong)
        { }
        public MessageTooLongException(string Message)
            : base(Message, ExceptionCodes.MessageTooLong)
        { }    
    }
    #endregion

    #region NoNewPasswordException
    /// <summary>
    /// Exception thrown when the new password is not supplied
    /// </summary>
    public class NoNewPasswordException : MessagingException
    {
        /// <summary>
        /// Cancel stays false. ChangePasswordAction throws this for a new password that is empty or
        /// under 6 characters.
        /// </summary>
        public NoNewPasswordException()
            : base("The new password is invalid. Please use at least 6 alphanumeric characters.", ExceptionCodes.NoNewPassword)
        { }
        public NoNewPasswordException(string Message)
            : base(Message, ExceptionCodes.NoNewPassword)
        { }    
    }
    #endregion
    #region NoSenderNameException
    /// <summary>
    /// Exception thrown when the sender name is not specified
    /// </summary>
    public class NoSenderNameException : MessagingException
    {
        public NoSenderNameException()
            : base("No sender name supplied", ExceptionCodes.NoSenderName)
        { }
        public NoSenderNameException(string Message)
            : base(Message, ExceptionCodes.NoSenderName)
        { }    
    }

    #endregion

    #region InvalidMessageIdException
    /// <summary>
    /// Exception thrown when a user-defined ID is not between 100000000 and 999999999.
    /// </summary>
    public class InvalidMessageIdException : MessagingException
    {
        /// <summary>
        /// The message reads the current MessageIDMinimum and MessageIDMaximum when the exception
        /// is constructed, so it follows any change to those values.
        /// </summary>
        public InvalidMessageIdException()
            : base(string.Format("InvalidMessageId - ID must be between {0} and {1}.", Common.Message.MessageIDMinimum, Common.Message.MessageIDMaximum), ExceptionCodes.InvalidMessageId)
        { }
        public InvalidMessageIdException(string Message)
            : base(Message, ExceptionCodes.InvalidMessageId)
        { }
    }
    #endregion
    #region NoReplyFileException
    /// <summary>
    /// Exception thrown when a replies file is not specified
    /// </summary>
    public class NoReplyFileException : MessagingException
    {
        /// <summary>
        /// Cancel stays false for a missing reply file name.
        /// </summary>
        public NoReplyFileException()
            : base("No reply filename supplied", ExceptionCodes.NoReplyFile)
        { }
        public NoReplyFileException(string Message)
            : base(Message, ExceptionCodes.NoReplyFile)
        { }    
    }
    #endregion

   #region BatchFullException
    /// <summary>
    /// Exception thrown when too many messages are put in a batch
    /// </summary>
    public class BatchFullException : MessagingException
    {
        /// <summary>
        /// Cancel stays false for a full batch.
        /// </summary>
        public BatchFullException()
            : base("The messages batch is already full", ExceptionCodes.BatchFull)
        { }
        public BatchFullException(string Message)
            : base(Message, ExceptionCodes.BatchFull)
        { }   
    }
    #endregion
    #region CheckReplyDeniedException
    /// <summary>
    /// Exception thrown when too many CheckReplyCommand messages
    /// </summary>
    public class CheckReplyDeniedException : MessagingException
    {
        /// <summary>
        /// Cancel is set: the caller must wait rather than retry at once.
        /// </summary>
        public CheckReplyDeniedException()
            : base("Check reply denied, please wait before calling CheckReply method again", ExceptionCodes.CheckReplyDenied)
        { Cancel = true; }
        public CheckReplyDeniedException(string Message)
            : base(Message, ExceptionCodes.CheckReplyDenied)
        { Cancel = true; }    
    }
    #endregion

    #region LibraryNotFoundException
    /// <summary>
    /// Exception thrown when the MSXML.dll library is not found or registered
    /// </summary>
    public class LibraryNotFoundException : MessagingException
    {
        /// <summary>
        /// Cancel is set, because retrying cannot load a missing library.
        /// </summary>
        public LibraryNotFoundException()
            : base("Required library is either not found or not properly registered", ExceptionCodes.LibraryNotFound)
        { Cancel = true; }
        public LibraryNotFoundException(string Message)
            : base(Message, ExceptionCodes.LibraryNotFound)
        { Cancel = true; }
    }

    #endregion
    #region InternetErrorException
    /// <summary>
    /// Exception thrown when an error occurred while sending through the internet
    /// </summary>
    public class InternetErrorException : MessagingException
    {
        /// <summary>
        /// Cancel is set on every send failure built from this type.
        /// </summary>
        public InternetErrorException()
            : base("Failed to send through the Internet, please check the Internet connection", ExceptionCodes.InternetError)
        { Cancel = true; }
        public InternetErrorException(string Message)
            : base(Message, ExceptionCodes.InternetError)
        { Cancel = true; }
    }

    #endregion
    #region InvalidResponseException
    /// <summary>
    /// Exception thrown when an invalid response is received from the server
    /// </summary>
    public class InvalidResponseException : MessagingException
    {
        /// <summary>
        /// Cancel stays false, so an invalid response may be retried.
        /// </summary>
        public InvalidResponseException()
            : base("Invalid response received, please check your firewall/proxy setting", ExceptionCodes.InvalidResponse)
        { }
        public InvalidResponseException(string Message)
            : base(Message, ExceptionCodes.InvalidResponse)
        { }
    }

    #endregion
    #region SendTimeOutException
    /// <summary>
    /// Exception thrown when timed out during SMS sending process
    /// </summary>
    public class SendTimeOutException : MessagingException
    {
        /// <summary>
        /// Cancel stays false, so a timeout may be retried.
        /// </summary>
        public SendTimeOutException()
            : base("Timed out while trying to send", ExceptionCodes.SendTimeOut)
        { }
        public SendTimeOutException(string Message)
            : base(Message, ExceptionCodes.SendTimeOut)
        { }
    }

    #endregion
    #region ServerDownException
    /// <summary>
    /// Exception thrown when the local server is offline
    /// </summary>
    public class ServerDownException : MessagingException
    {
        /// <summary>
        /// Cancel is set once all servers are reported down.
        /// </summary>
        public ServerDownException()
            : base("All lorledor servers are currently down, please call lorledor to let us know", ExceptionCodes.ServerDown)
        { Cancel = true; }
        public ServerDownException(string Message)
            : base(Message, ExceptionCodes.ServerDown)
        { Cancel = true; }    
    }

    #endregion
    #region NoInternetException
    /// <summary>
    /// Exception thrown with no Internet connection is present
    /// </summary>
    public class NoInternetException : MessagingException
    {
        /// <summary>
        /// Cancel is set when no connection is present.
        /// </summary>
        public NoInternetException()
            : base("No Internet connection is present", ExceptionCodes.NoInternet)
        { Cancel = true; }
        public NoInternetException(string Message) : base(Message, ExceptionCodes.NoInternet)
        { Cancel = true; }
    }

    #endregion
    #region InvalidUserPassException
    /// <summary>
    /// Exception thrown when the Username or Password are invalid
    /// </summary>
    public class InvalidUserPassException : MessagingException
    {
        /// <summary>
        /// Cancel is set. UpdateUserDetailsAction and ChangePasswordAction throw this for a blank
        /// user or password before posting.
        /// </summary>
        public InvalidUserPassException()
            : base("An invalid Username or Password was supplied", ExceptionCodes.InvalidUserPass)
        { Cancel = true; }
        public InvalidUserPassException(string Message) : base(Message, ExceptionCodes.InvalidUserPass)
        { Cancel = true; }
    }

    #endregion
    #region InsufficientDailyCreditException
    /// <summary>
    /// Exception thrown when the daily credit allowance is exceeded
    /// </summary>
    public class InsufficientDailyCreditException : MessagingException
    {
        /// <summary>
        /// Cancel is set, since resending the same batch would exceed the daily limit again.
        /// </summary>
        public InsufficientDailyCreditException()
            : base("Insufficient daily credit limit to send the last messages batch", ExceptionCodes.InsufficientDailyCredit)
        { Cancel = true; }
        public InsufficientDailyCreditException(string Message) : base(Message, ExceptionCodes.InsufficientDailyCredit)
        { Cancel = true; }
    }

    #endregion
    #region InsufficientCreditException
    /// <summary>
    /// Exception thrown when the credit is insufficient
    /// </summary>
    public class InsufficientCreditException : MessagingException
    {
        /// <summary>
        /// Cancel is set, since resending cannot succeed without more credit.
        /// </summary>
        public InsufficientCreditException()
            : base("Insufficient credit to send the last messages batch", ExceptionCodes.InsufficientCredit)
        { Cancel = true; }
        public InsufficientCreditException(string Message)
            : base(Message, ExceptionCodes.InsufficientCredit)
        { Cancel = true; }
    }
    #endregion


    #region UnrecognizedErrorException
    /// <summary>
    /// Exception thrown when and unrecognized response code is received
    /// </summary>
    public class UnrecognizedErrorException : MessagingException
    {
        private bool _posted;

        /// <summary>
        /// Every constructor sets Cancel. The posted flag is stored exactly as the caller passes
        /// it.
        /// </summary>
        public UnrecognizedErrorException(bool posted)
            : base("There was an unrecognised error", ExceptionCodes.UnrecognizedError)
        { 
            Cancel = true;
            _posted = posted;
        }

        /// <summary>
        /// Assigns ActionType through the property, because the base constructor used here does not
        /// take an action.
        /// </summary>
        public UnrecognizedErrorException(bool posted, ActionTypes action)
            : base("There was an unrecognised error", ExceptionCodes.UnrecognizedError)
        {
            Cancel = true;
            _posted = posted;
            ActionType = action;
        }

        public UnrecognizedErrorException(bool posted, ActionTypes action, string Message)
            : base(Message, ExceptionCodes.UnrecognizedError) 
        { 
            Cancel = true;             
            _posted = posted;
            ActionType = action;
        }

        /// <summary>
        /// It is settable, so the flag can be corrected after construction.
        /// </summary>
        public bool Posted
        {
            get { return _posted; }
            set { _posted = value; }
        }
    }
    #endregion
}
