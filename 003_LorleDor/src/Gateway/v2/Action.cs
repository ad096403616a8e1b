using System;
using LorleDor.Exceptions;

namespace LorleDor.Gateway.v2
{
    /// <summary>
    /// Base of the v2 gateway actions. Each builds a line-based post ("m4u", USER=, PASSWORD=,
    /// VER=, a command block, a lone ".") and reads the reply: a first line "code text", then
    /// data lines up to a lone ".". Codes 100-199 are success; other codes are the gateway's
    /// errors, numbered as <see cref="ExceptionCodes"/>.
    /// </summary>
    internal abstract class Action : IAction
    {
        protected internal static readonly object objLock = new object();

        public abstract ActionTypes ActionType { get; }

        internal abstract string GetPost(Account account);

        internal abstract Return ProcessResponse(string Response);

        internal abstract Return ReturnException(MessagingException ex);

        /// <summary>
        /// Splits a gateway reply into code, text and data lines. A reply that is not in that
        /// form, or carries an error code, comes back with Exception set.
        /// </summary>
        internal static T ProcessResponse<T>(string Response) where T : Return, new()
        {
            T ret = new T();
            string[] lines = (Response ?? "").Split('\n');
            string first = lines[0].TrimEnd('\r');
            int space = first.IndexOf(' ');
            string code = space < 0 ? first : first.Substring(0, space);
            int value;
            if (!Int32.TryParse(code, out value))
            {
                ret.Exception = new InvalidResponseException();
                ret.ReturnText = ret.Exception.Message;
                return ret;
            }
            ret.ReturnValue = value;
            ret.ReturnText = space < 0 ? "" : first.Substring(space + 1).Trim();
            for (int i = 1; i < lines.Length && lines[i].TrimEnd('\r') != "."; i++)
                ret.ReturnData.Add(lines[i]);
            if (value < 100 || value > 199) ret.Exception = ExceptionFromCode(value, ret.ReturnText);
            return ret;
        }

        private static MessagingException ExceptionFromCode(int code, string text)
        {
            bool hasText = !string.IsNullOrEmpty(text);
            switch ((ExceptionCodes)code)
            {
                case ExceptionCodes.LoginError: return hasText ? new LoginErrorException(text) : new LoginErrorException();
                case ExceptionCodes.PhoneNumberError: return hasText ? new PhoneNumberErrorException(text) : new PhoneNumberErrorException();
                case ExceptionCodes.EmptyMessage: return hasText ? new EmptyMessageException(text) : new EmptyMessageException();
                case ExceptionCodes.MessageTooLong: return hasText ? new MessageTooLongException(text) : new MessageTooLongException();
                case ExceptionCodes.NoNewPassword: return hasText ? new NoNewPasswordException(text) : new NoNewPasswordException();
                case ExceptionCodes.NoSenderName: return hasText ? new NoSenderNameException(text) : new NoSenderNameException();
                case ExceptionCodes.InvalidMessageId: return hasText ? new InvalidMessageIdException(text) : new InvalidMessageIdException();
                case ExceptionCodes.BatchFull: return hasText ? new BatchFullException(text) : new BatchFullException();
                case ExceptionCodes.CheckReplyDenied: return hasText ? new CheckReplyDeniedException(text) : new CheckReplyDeniedException();
                case ExceptionCodes.ServerDown: return hasText ? new ServerDownException(text) : new ServerDownException();
                case ExceptionCodes.InvalidUserPass: return hasText ? new InvalidUserPassException(text) : new InvalidUserPassException();
                case ExceptionCodes.InsufficientDailyCredit: return hasText ? new InsufficientDailyCreditException(text) : new InsufficientDailyCreditException();
                case ExceptionCodes.InsufficientCredit: return hasText ? new InsufficientCreditException(text) : new InsufficientCreditException();
                default: return hasText ? new UnrecognizedErrorException(true, ActionTypes.NotSpecified, text) : new UnrecognizedErrorException(true);
            }
        }
    }
}
