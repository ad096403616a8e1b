/*
 * XML gateway result holding the replies received for an account. Replies starts as an empty list,
 * and XmlArray serializes it as a wrapped list.
 */
using LorleDor.Common;
using System.Xml.Serialization;

namespace LorleDor.Gateway.xml
{
    internal class RepliesReturn : Return
    {
        private MessageList _replies = new MessageList();
        
        #region ctor

        internal RepliesReturn() : base()
        {
        }
        #endregion

        #region Properties

        [XmlArray]
        public MessageList Replies
        {
            get { return _replies; }
            set { _replies = value; }
        }

        #endregion

    }    
}
