/*
 * Represents the XML gateway credit-check command. GetPost serializes the account and this action
 * inside a Header. ProcessResponse reads the reply as a CreditReturn and keeps its balance for the
 * Balance property. ExtraTypes supplies the base type list when posting and CreditReturn when
 * reading a response, and the cast in ProcessResponse expects that type.
 */
using System;
using System.Xml.Serialization;

namespace LorleDor.Gateway.xml
{

    [XmlType("CheckCredit"),Serializable()]
    internal class CheckCreditAction : Action
    {
        #region Properties
        [XmlAttribute("Command")]
        public override string CommandName
        {
            get { return "CheckCredit"; }
            // The empty setter lets XmlSerializer include the property while the command name
            // stays fixed.
            set { }
        }

        private int _balance = 0;

        [XmlIgnore]
        public override ActionTypes ActionType
        {
            get { return ActionTypes.CheckCredit; }
        }

        #endregion

        #region Overrides
        internal override string GetPost(Account account)
        {
            Header<CheckCreditAction> h1 = new Header<CheckCreditAction>(account, this);
            return h1.Serialize();
        }

        internal override Type[] ExtraTypes(bool forPost)
        {
            if (forPost)
                return base.ExtraTypes(forPost);
            else
                return new Type[] { typeof(CreditReturn) };
        }

        internal override Return ProcessResponse(string Response)
        {
            try
            {
                CreditReturn r = (CreditReturn)( base.ProcessResponse(Response) );
                _balance = r.Balance;
                return r;
            }
            catch(Exception x)
            {
                throw x;
            }
            
        }
        #endregion
        #region Properties

        internal int Balance
        {
            get { return _balance; }
        }

        #endregion
    }

}
