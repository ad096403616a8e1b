/*
 * Holds incoming messages and can fill itself with replies fetched from the gateway for an
 * account. New replies are appended after whatever the list already holds.
 */
using System;
using System.Collections.Generic;

namespace LorleDor.Common
{
    /// <summary>
    /// A List of MessageIn objects
    /// </summary>
    [Serializable()]
    public class MessageList : List<MessageIn>
    {
        public bool CheckForReplies(Account account)
        {
            Gateway.v2.CheckRepliesAction a = new Gateway.v2.CheckRepliesAction();
            // The gateway result is cast to the v2 replies type, and its Success is returned even
            // when no replies arrived.
            Gateway.v2.RepliesReturn r = (Gateway.v2.RepliesReturn)Messaging.MessageController.PostToGateway(account, a);
            
            if (r.Replies.Count > 0)
            {
                this.AddRange(r.Replies);    
            }

            return r.Success;
        }
       
        
    }

}
