using System;
using System.Xml.Serialization;

namespace LorleDor.Common
{
    /// <summary>
    /// Base of every message, sent or received. A new message's ID is -1 until a queue gives it
    /// one; replies and delivery reports carry the ID of the message they answer.
    /// </summary>
    [Serializable()]
    public abstract class Message
    {
        /// <summary>
        /// The range a user-defined message ID is to keep within.
        /// </summary>
        public static int MessageIDMinimum = 100000000;
        public static int MessageIDMaximum = 999999999;

        private int _messageID = -1;

        [XmlAttribute]
        public int MessageID
        {
            get { return _messageID; }
            set { _messageID = value; }
        }
    }

    /// <summary>
    /// Base of what the gateway hands back: replies and delivery reports.
    /// </summary>
    [Serializable()]
    [XmlInclude(typeof(DeliveryReport)), XmlInclude(typeof(SMS.SMSReply)), XmlInclude(typeof(Voice.VoiceReply))]
    public abstract class MessageIn : Message
    {
        private int _age;
        private string _phoneNumber = "";

        /// <summary>
        /// Hours since the gateway received it.
        /// </summary>
        public int Age
        {
            get { return _age; }
            set { _age = value; }
        }

        /// <summary>
        /// The number the reply came from.
        /// </summary>
        public string PhoneNumber
        {
            get { return _phoneNumber; }
            set { _phoneNumber = value; }
        }

        public abstract string MessageText { get; set; }
    }
}
