/*
 * Gateway v2 result that adds a queue of sent messages to the credit result. XmlArray makes
 * SentItems serialize as a wrapped list.
 */
using LorleDor.Common;
using System.Xml.Serialization;

namespace LorleDor.Gateway.v2
{
    internal class SentMessagesReturn : CreditReturn
    {
        private MessageQueue _sentItems = new MessageQueue();

        public SentMessagesReturn() : base()
        {
        }

        [XmlArray]
        public MessageQueue SentItems
        {
            get { return _sentItems; }
            set { _sentItems = value; }
        }
    }
}
