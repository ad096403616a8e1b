/*
 * Builds one v2 post for a whole queue and, on a success reply, marks every queued message as
 * sent. Building the post and reading the reply both lock objLock, which all v2 actions share, so
 * they are serialized across actions. The queue is kept so the result can report which items it
 * covers.
 */
using System;
using System.Text;
using LorleDor.Common;
using LorleDor.Exceptions;

namespace LorleDor.Gateway.v2
{
    /// <summary>
    /// Posts a batch of messages, one PostString line each, in the MESSAGES block. The reply
    /// carries the balance left ("OK n credits remaining") as the credit check's does.
    /// </summary>
    internal class SendMessagesAction : Action
    {
        private MessageQueue _messages;

        internal SendMessagesAction(MessageQueue Messages)
        {
            _messages = Messages;
        }

        public override ActionTypes ActionType
        {
            get { return ActionTypes.SendMessages; }
        }

        internal override string GetPost(Account account)
        {
            // Fails before any text is built when either credential is empty.
            if (string.IsNullOrEmpty(account.User) || string.IsNullOrEmpty(account.Password))
                throw new InvalidUserPassException();

            lock (objLock)
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("m4u\n");
                sb.AppendFormat("USER={0}\n", account.User);
                sb.AppendFormat("PASSWORD={0}\n", account.Password);
                sb.AppendFormat("VER={0}\n", Messaging.MessageController.Version);
                sb.Append("MESSAGES\n");
                foreach (MessageOut message in _messages)
                    sb.Append(message.PostString()).Append("\n");
                sb.Append(".\n");
                return sb.ToString();
            }
        }

        internal override Return ProcessResponse(string Response)
        {
            lock (objLock)
            {
                SentMessagesReturn ret = ProcessResponse<SentMessagesReturn>(Response);
                // Set on failure too, so callers can see which messages the result refers to.
                ret.SentItems = _messages;
                // Success is set only when the text carries the balance; a success code without it
                // leaves Success at its default and the messages unmarked.
                if (ret.Exception == null && ret.ReturnText.Contains("credits remaining"))
                {
                    // For ReturnText "OK 250 credits remaining": IndexOf(' ', 4) is 6, so
                    // Substring(3, 3) gives "250". This relies on a two-letter word and a space
                    // before the number.
                    ret.Balance = Int32.Parse(ret.ReturnText.Substring(3, ret.ReturnText.IndexOf(' ', 4) - 3).Trim());
                    ret.Success = true;
                    foreach (MessageOut message in _messages)
                    {
                        message.SendStatus = MessageSendingStatus.Sent;
                        // A delayed or recurring message is Scheduled; any other is Pending
                        // delivery.
                        message.DeliveryStatus = (message.Delay > 0 || message.Recurring != null) ? MessageDeliveryStatus.Scheduled : MessageDeliveryStatus.Pending;
                    }
                }
                return ret;
            }
        }

        internal override Return ReturnException(MessagingException ex)
        {
            // Keeps SentItems so a failure still names the batch it applies to.
            return new SentMessagesReturn() { Exception = ex, ReturnText = ex.Message, SentItems = _messages };
        }
    }
}
