using System;
using System.Xml;
using System.Xml.Serialization;
using LorleDor.Common;

namespace LorleDor.Gateway.xml
{
    [Serializable()]
    [XmlType("SendMessages")]
    internal class SendMessagesAction : Action
    {
        private MessageQueue _messages;

        //constructors
        internal SendMessagesAction()
        {
        }

        /// <summary>
        /// The queue is kept by reference; AddCustomXML reads it when the post is built, not when
        /// the action is constructed.
        /// </summary>
        internal SendMessagesAction(MessageQueue Messages)
        {
            _messages = Messages;
        }

        [XmlIgnore()]
        public override ActionTypes ActionType
        {
            get { return ActionTypes.SendMessages; }
        }

        [XmlAttribute("Command")]
        public override string CommandName { get { return "SendMessages"; } set { } }

        internal override string GetPost(Account account)
        {

            Header<SendMessagesAction> header = new Header<SendMessagesAction>(account, this);

            return header.Serialize();
        }

        internal override Type[] ExtraTypes(bool forPost)
        {
            // Every concrete message and schedule type that can appear in the posted Messages must
            // be listed here, or serialization fails on it.
            if (forPost)
            {
                //Used in HTTP POST 
                return new Type[] { typeof(Action), typeof(SendMessagesAction), typeof(MessageQueue),
                    typeof(SMS.SMSMessage), typeof(MMS.MMSMessage), typeof(Schedule.Scheduled) };
            }
            else
            {
                // For the response no extra types are declared, so only the base Return shape is
                // read back.
                return new Type[0];
            }
        }

        internal override void AddCustomXML(ref XmlDocument doc)
        {

            //Create a Messages Node
            XmlNode MessagesNode = doc.CreateElement("Messages");

            //Go through each message and call it's AddToXML method
            foreach (MessageOut Message in _messages)
            {                
                // Each message writes its own element into the shared Messages node, in queue
                // order.
                Message.AddToXML(ref MessagesNode);
            }

            // Requires the document to already hold a LorleDor root with an Action child; a
            // missing node gives a null reference.
            doc["LorleDor"]["Action"].AppendChild(MessagesNode);

        }


    }
}
