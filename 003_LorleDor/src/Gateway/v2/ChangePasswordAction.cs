/*
 * Builds the line-based v2 gateway request that changes an account's password and interprets the
 * text reply. GetPost checks the current credentials and the new password before it builds the
 * request. ProcessResponse parses the reply through the shared base parser and sets Success when
 * the return text starts with OK. ReturnException wraps a messaging exception, with its message,
 * into a SuccessReturn, so callers get a result object instead of a throw.
 */
using System;

namespace LorleDor.Gateway.v2
{
    internal class ChangePasswordAction : Action
    {
        #region ctor
        internal ChangePasswordAction(string NewPassword)
        {
            _newPassword = NewPassword;
        }
        #endregion

        #region members
        private string _newPassword;
        #endregion
        #region overrides

        public override ActionTypes ActionType
        {
            get
            {
                return ActionTypes.ChangePassword;
            }
        }

        internal override string GetPost(Account account)
        {
            if (string.IsNullOrEmpty(account.User) || string.IsNullOrEmpty(account.Password))
                throw new Exceptions.InvalidUserPassException();
            // A null, empty or too-short new password is rejected; e.g. "abc12" (5 characters)
            // throws NoNewPasswordException, while "abc123" passes.
            if (string.IsNullOrEmpty(_newPassword) || _newPassword.Length < 6)
                throw new Exceptions.NoNewPasswordException();

            lock (objLock)
            {
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                // The request is newline-separated: a header line, then the credential and version
                // lines, then the command, ending with a line holding a single dot.
                sb.Append("m4u\n");
                sb.AppendFormat("USER={0}\n", account.User);
                sb.AppendFormat("PASSWORD={0}\n", account.Password);
                sb.AppendFormat("VER={0}\n", Messaging.MessageController.Version);
                sb.AppendFormat("NEWPASSWORD {0}\n", _newPassword);
                sb.Append(".\n");
                return sb.ToString();
            }
        }
        internal override Return ProcessResponse(String Response)
        {
            lock (objLock)
            {
                try
                {
                    SuccessReturn sr = Action.ProcessResponse<SuccessReturn>(Response);
                    sr.Success = sr.ReturnText.StartsWith("OK");
                    return sr;
                }
                catch (Exception x)
                {
                    throw x;
                }
            }
        }
        #endregion
        #region abstract overrides
        internal override Return ReturnException(Exceptions.MessagingException ex)
        {
            SuccessReturn res = new SuccessReturn();
            res.Exception = ex;
            res.ReturnText = ex.Message;
            return res;
        }
        #endregion
    }
}
