/*
 * Builds the line-based v2 gateway request that sends an account's contact details and reads the
 * text reply. GetPost checks the credentials first, then writes only those contact fields that
 * have values. ProcessResponse uses the shared parser and sets Success when the return text starts
 * with OK. ReturnException turns a messaging exception into a result object.
 */
using System;
using System.Text;

namespace LorleDor.Gateway.v2
{
	/// <summary>
	/// Summary description for UpdateUserDetailsAction.
	/// </summary>
	internal class UpdateUserDetailsAction : Action
	{
		public override ActionTypes ActionType 
		{
			get 
			{
				return ActionTypes.UpdateDetails;
			}
		}
		internal override string GetPost(Account account)
		{
            if (string.IsNullOrEmpty(account.User) || string.IsNullOrEmpty(account.Password))
                throw new Exceptions.InvalidUserPassException();

            lock (objLock)
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("m4u\n");
                sb.AppendFormat("USER={0}\n", account.User);
                sb.AppendFormat("PASSWORD={0}\n", account.Password);
                sb.AppendFormat("VER={0}\n", Messaging.MessageController.Version);
                if (! string.IsNullOrEmpty(account.ContactEmail))
                    sb.AppendFormat("EMAIL={0}\n", account.ContactEmail);
                if (! string.IsNullOrEmpty(account.ContactPhone))
                    sb.AppendFormat("CONTACT={0}\n", account.ContactPhone);
                // NAME is written when either part exists. Joining with a space and then trimming
                // removes the stray gap; e.g. first name "Ann" with an empty last name gives
                // "Ann", not "Ann ".
                if (! string.IsNullOrEmpty(account.ContactFirstName) || ! string.IsNullOrEmpty(account.ContactLastName) )
                    sb.AppendFormat("NAME={0}\n", string.Join(" ", new string[] {account.ContactFirstName, account.ContactLastName}).Trim());

                // The MESSAGES line follows the optional fields and comes just before the dot
                // terminator.
                sb.Append("MESSAGES\n");
                sb.Append(".\n");
                return sb.ToString();
            }
		}

		internal override Return ProcessResponse(string Response)
		{
			lock (objLock)
			{
				try {
					SuccessReturn sr = Action.ProcessResponse<SuccessReturn>(Response);
					sr.Success = sr.ReturnText.StartsWith("OK");
					return sr;
				} catch ( Exception x ) {
					throw x;	
				}
			}
        }
        internal override Return ReturnException(Exceptions.MessagingException ex)
        {
            SuccessReturn res = new SuccessReturn();
            res.Exception = ex;
            res.ReturnText = ex.Message;
            return res;
        }
    }
}
