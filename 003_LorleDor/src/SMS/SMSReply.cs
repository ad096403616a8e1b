using System;
using System.Xml.Serialization;
using LorleDor.Common;

namespace LorleDor.SMS
{
    /// <summary>
    /// This object represents a Reply SMS Message that was stored within the SMS Inbox on a handset
    /// </summary>
    [Serializable()]
    public class SMSReply : MessageIn
    {
        /// <summary>
        /// Empty rather than null when the gateway sends no text.
        /// </summary>
        private string _messageText = "";
        /// <summary>
        /// Internal constructor: only the library creates replies.
        /// </summary>
        internal SMSReply() : base() { }
        /// <summary>
        /// Replys dont contain the message text that they are replolying to as per the current Gateway definition
        /// </summary>
        public override string MessageText
        {
            get
            {
                return _messageText;
            }
            set
            {
                _messageText = value;
            }
        }
    }
}
