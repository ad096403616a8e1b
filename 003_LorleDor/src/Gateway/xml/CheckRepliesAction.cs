/*
 * Represents the XML gateway reply-check command, posted inside a Header built from the account
 * and this action. When the reply comes back as a RepliesReturn with a return value of 100, its
 * replies are added to the shared InBox of MessageController. Any other value returns the result
 * without touching the inbox.
 */
using System;
using System.Xml.Serialization;

namespace LorleDor.Gateway.xml
{
    [XmlType("CheckReplies"), Serializable()]
    internal class CheckRepliesAction : Action
    {
        #region Properties
        [XmlAttribute("Command")]
        public override string CommandName
        {
            get { return "CheckReplies"; }
            set { }
        }

        [XmlIgnore]
        public override ActionTypes ActionType
        {
            get { return ActionTypes.CheckReplies; }
        }

        #endregion

        #region Overrides
        internal override string GetPost(Account account)
        {
            Header<CheckRepliesAction> h1 = new Header<CheckRepliesAction>(account, this);
            return h1.Serialize();
        }

        /// <summary>
        /// Posting uses the base type list, while reading adds RepliesReturn so the response can be
        /// read as that type.
        /// </summary>
        internal override Type[] ExtraTypes(bool forPost)
        {
            if (forPost)
                return base.ExtraTypes(forPost);
            else
                return new Type[] { typeof(RepliesReturn) };
        }

        internal override Return ProcessResponse(string Response)
        {
            try
            {
                RepliesReturn r = (RepliesReturn)( base.ProcessResponse(Response) );
                if ( r.ReturnValue == 100) 
                    Messaging.MessageController.InBox.AddRange(r.Replies);
                
                return r;
            }
            catch(Exception x)
            {
                throw x;
            }
            
        }
        #endregion
    }    
}
