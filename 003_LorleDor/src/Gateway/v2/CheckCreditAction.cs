using System;
using System.Xml.Serialization;
using LorleDor.Common;

namespace LorleDor.Gateway.v2
{
    /// <summary>
    /// Builds the classic line-based credit request rather than XML, and parses the balance out of
    /// the reply text.
    /// </summary>
    internal class CheckCreditAction : Action
    {
        //Custom Action to return the number of credits available to the account

        public override ActionTypes ActionType
        {
            get { return ActionTypes.CheckCredit; }
        }

        //public methods

        internal override string GetPost(Account account)
        { 
            //Generates the HTTP POST To use in the web action

            if (string.IsNullOrEmpty(account.User) || string.IsNullOrEmpty(account.Password))
                throw new Exceptions.InvalidUserPassException();

            // objLock is not declared here; whatever it guards is held only while the request text
            // is assembled.
            lock (objLock)
            {

                System.Text.StringBuilder sb = new System.Text.StringBuilder();

                //This needs to work like a classic comms action.  Just return get message back
                sb.Append("m4u" + "\n");
                sb.AppendFormat("USER={0}\n", account.User);
                sb.AppendFormat("PASSWORD={0}\n", account.Password);
                sb.AppendFormat("VER={0}\n", LorleDor.Messaging.MessageController.Version);
                // The request ends with an empty MESSAGES section closed by a lone ".", so the
                // gateway only reports the account state and sends nothing.
                sb.Append("MESSAGES\n");
                sb.Append("." + "\n");


                return sb.ToString();
            }
        }

        internal override Return ProcessResponse(string Response)
        {

            lock (objLock)
            {
                try
                {
                    CreditReturn Return = Action.ProcessResponse<CreditReturn>(Response);

                    if ((!string.IsNullOrEmpty(Return.ReturnText)) &&
                        (Return.ReturnText.Contains("credits remaining")))
                    {
                        // Takes the text from index 3 up to the first space found at or after
                        // index 4. For "OK 250 credits remaining" that gives "250". A reply with
                        // no space after index 4 makes IndexOf return -1, so Substring throws.
                        string balance = Return.ReturnText.Substring(3, Return.ReturnText.IndexOf(' ', 4) - 3);
                        // Success is set only when the reply mentions "credits remaining" and the
                        // number parses; otherwise the deserialized Return comes back unchanged.
                        Return.Balance = Int32.Parse(balance.Trim());
                        Return.Success = true;
                    }

                    return Return;
                }
                catch (Exception ex)
                {
                    // Rethrowing with "throw ex" resets the stack trace to this line.
                    throw ex;
                }
            }
        }

        internal override Return ReturnException(Exceptions.MessagingException ex)
        {
            // Lets a failed credit check reach callers as a CreditReturn that carries the error
            // and its text.
            return new CreditReturn {Exception = ex, ReturnText = ex.Message};
        }

       
            //Credit return is based off Return anyway.  Therefore, there is no area to
            //return anything other than the Exception and message.

    }
}
