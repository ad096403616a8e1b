/*
 * Represents the XML gateway command that sends an account's contact details. GetPost stores the
 * account before serializing, because the ContactEmail, ContactPhone and ContactName attributes
 * read through that stored account. GetPost must therefore run before these properties are read.
 * ExtraTypes lists Action and this type when posting, and no extra types when reading the reply.
 */
using System;
using System.Xml.Serialization;

namespace LorleDor.Gateway.xml
{
    [XmlType("UpdateDetails"), Serializable()]
    internal class UpdateDetailsAction : Action
    {
        private Account _account;
        
        #region Properties
        [XmlAttribute("Command")]
        public override string CommandName
        {
            get { return "UpdateDetails"; }
            set { }
        }

        [XmlIgnore]
        public override ActionTypes ActionType
        {
            get { return ActionTypes.UpdateDetails; }
        }

        #endregion

        #region Overrides
        internal override string GetPost(Account account)
        {
            _account = account;
            Header<UpdateDetailsAction> h1 = new Header<UpdateDetailsAction>(account, this);
            return h1.Serialize();
        }

        internal override Type[] ExtraTypes(bool forPost)
        {
            if (forPost)
            {
                return new Type[] { typeof(Action), typeof(UpdateDetailsAction) };
            }
            else
            {
                return new Type[0];
            }
        }


        #endregion

        #region Properties
        [XmlAttribute]
        public string ContactEmail
        {
            get { return _account.ContactEmail; }
            set 
            {
                _account.ContactEmail = value;
            }
        }

        [XmlAttribute]
        public string ContactPhone
        {
            get { return _account.ContactPhone; }
            set
            {
                _account.ContactPhone = value;
            }
        }

        [XmlAttribute]
        public string ContactName
        {
            // First and last name are joined with a space and trimmed, so a missing part leaves no
            // stray space. The empty setter keeps the attribute serializable while discarding any
            // input.
            get { return string.Join(" ", new string[] { _account.ContactFirstName, _account.ContactLastName }).Trim(); }
            set { }
        }

        #endregion

    }
}
