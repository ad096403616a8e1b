/*
 * Event-argument classes that carry a result from the messaging code to its event handlers: a
 * status text with an optional exception, the queue of sent messages, the list of received
 * messages, a credit balance, a success flag for three different operations, or a raw exception.
 * Each class only stores the value given to its constructor and exposes it through a property with
 * a public setter, so a handler can read it and also overwrite it.
 */
using System;

namespace LorleDor.Events 
{
    //Event Arguments objects

    public class MessagingStatusEventArgs : EventArgs
    {

        private string _message;
        private LorleDor.Exceptions.MessagingException _exception;

        internal MessagingStatusEventArgs(string message)
        {
            _message = message;
        }

        /// <summary>
        /// The text is built as "Error:" plus the exception's message, so an exception with message
        /// "Timeout" gives "Error:Timeout" and keeps the exception itself as well; the string-only
        /// constructor leaves Exception null.
        /// </summary>
        internal MessagingStatusEventArgs(LorleDor.Exceptions.MessagingException exception)
        {
            _message = "Error:" + exception.Message;
            _exception = exception;
        }

        public string Message
        {
            get { return _message; }
            set { _message = value; }
        }

        public Exceptions.MessagingException Exception
        {
            get { return _exception; }
            set { _exception = value; }
        }

    }


    public class MessagesSentEventArgs : EventArgs
    {

        private Common.MessageQueue _messages;

        /// <summary>
        /// Stores the reference to the queue it is given rather than a copy, so a handler sees and
        /// can change the same MessageQueue object the sender holds.
        /// </summary>
        internal MessagesSentEventArgs(Common.MessageQueue messages)
        {
            _messages = messages;
        }

        public Common.MessageQueue Messages
        {
            get { return _messages; }
            set { _messages = value; }
        }
    }

    public class MessagesReceivedEventArgs : EventArgs
    {

        private Common.MessageList _messages;

        internal MessagesReceivedEventArgs(Common.MessageList messages)
        {
            _messages = messages;
        }

        public Common.MessageList Messages
        {
            get { return _messages; }
            set { _messages = value; }
        }
    }

    public class CreditCheckedEventArgs : EventArgs
    {
        private int _balance;

        /// <summary>
        /// The balance is stored exactly as passed, with no range check, so the raiser decides what
        /// the number means.
        /// </summary>
        internal CreditCheckedEventArgs(int balance)
        {
            _balance = balance;
        }

        public int Balance
        {
            get { return _balance; }
            set { _balance = value; }
        }

    }

    public class DetailsUpdatedEventArgs : EventArgs
    {

        private bool _success;

        internal DetailsUpdatedEventArgs(bool success)
        {
            _success = success;
        }

        public bool Success
        {
            get { return _success; }
            set { _success = value; }
        }
    }

    public class ConnectionCheckedEventArgs : EventArgs
    {
        private bool _success;

        internal ConnectionCheckedEventArgs(bool success)
        {
            _success = success;
        }
        public bool Success
        {
            get { return _success; }
            set { _success = value; }
        }
    }

    public class RepliesConfirmedEventArgs : EventArgs
    {
        private bool _success;

        internal RepliesConfirmedEventArgs(bool success)
        {
            _success = success;
        }

        public bool Success
        {
            get { return _success; }
            set { _success = value; }
        }
    }

    public class ErrorThrownEventArgs : EventArgs
    {
        private Exception _ex;

        /// <summary>
        /// Unlike the other constructors here, this one is public, so code outside the assembly can
        /// also create this argument object.
        /// </summary>
        public ErrorThrownEventArgs(Exception ex)
        {
            _ex = ex;
        }

        public Exception Ex
        {
            get { return _ex; }
            set { _ex = value; }
        }
    }




}
