using System;
using System.Text;

using LorleDor.Exceptions;

namespace LorleDor.Gateway.v2
{
    /// <summary>
    /// Implements the ConfirmReplies web request action.
    /// </summary>
    class ConfirmRepliesAction:Action
    {
        /// <summary>
        /// Gets the type of the action.
        /// </summary>
        /// <value>ActionTypes enum type specifying the action.</value>
        public override ActionTypes ActionType
        {
            get { return ActionTypes.ConfirmReplies; }
        }
        /// <summary>
        /// Returns the content of the POST.
        /// </summary>
        /// <param name="account">Account details.</param>
        /// <returns>Content of the post.</returns>
        internal override string GetPost(Account account)
        {
            // Empty credentials fail before the lock is taken and before any post is built.
            if (string.IsNullOrEmpty(account.User) || string.IsNullOrEmpty(account.Password))
                throw new InvalidUserPassException();

            // objLock is static on Action, so building a post here never overlaps with any action
            // parsing a response.
            lock (objLock)
            {
                // The post is newline-separated lines that open with a header line and end with a
                // line holding only ".".
                StringBuilder strPost = new StringBuilder();

                // POST top
                strPost.Append("m4u\n");

                // User name
                strPost.AppendFormat("USER={0}#\n", account.User);

                // Password
                strPost.AppendFormat("PASSWORD={0}\n", account.Password);
                // Version                
                strPost.AppendFormat("VER={0}\n", Messaging.MessageController.Version);

                // Command
                strPost.Append("CONFIRM_RECEIVED\n");

                // End of POST
                strPost.Append(".\n");

                return strPost.ToString();
            }
        }
        /// <summary>
        /// Process the response.
        /// </summary>
        /// <param name="Response">Response from the server.</param>
        /// <returns>Return object.</returns>
        internal override Return ProcessResponse(string Response)
        {
            lock (Action.objLock)
            {
                SuccessReturn ret;
                try
                {
                    ret = ProcessResponse<SuccessReturn>(Response);
                    // Only a return value of exactly 100 counts as success. Any other code still
                    // returns normally, with Success set to false rather than an exception.
                    if (ret.ReturnValue == 100)
                    {
                        ret.Success = true;
                    }
                    else
                    {
                        ret.Success = false;
                    }
                    return ret;
                }
                catch (Exception ex) { throw ex; }
            }
        }

        /// <summary>
        /// Returns a return object when an exception happened.
        /// </summary>
        /// <param name="ex">The http client error exception.</param>
        /// <returns>Return object.</returns>
        internal override Return ReturnException(Exceptions.MessagingException ex)
        {
            // Failures come back as the same SuccessReturn type as the normal path, so callers
            // handle one return type.
            return new SuccessReturn() { Exception = ex, ReturnText = ex.Message };
        }
    }
}
