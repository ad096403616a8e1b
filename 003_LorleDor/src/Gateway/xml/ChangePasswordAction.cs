/*
 * Builds the post body for a password-change request by handing the account and this action to a
 * generic Header, which serializes it to a string.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

namespace LorleDor.Gateway.xml
{
    [Serializable()]
    [XmlType("ChangePassword")]
    internal class ChangePasswordAction : Action
    {

        private string _newPassword;

        [XmlAttribute("Command")]
        public override string CommandName { get { return "ChangePassword"; } set { } }

        /// <summary>
        /// Excluded from the XML so the enum is not written beside the Command attribute.
        /// </summary>
        [XmlIgnore()]
        public override ActionTypes ActionType
        {
            get { return ActionTypes.ChangePassword; }
        }

        internal ChangePasswordAction(string NewPassword)
        {
            _newPassword = NewPassword;
        }

        /// <summary>
        /// Public, as Header writes only public attribute properties into the post.
        /// </summary>
        [XmlAttribute("NewPassword")]
        public string NewPassword { get { return _newPassword; } set { _newPassword = value; } }

        internal override string GetPost(Account account)
        {

            // The header is typed to this action so it can read its public attribute properties.
            Header<ChangePasswordAction> header = new Header<ChangePasswordAction>(account, this);
            return header.Serialize();
        }

    }
}
