/*
 * Gateway v2 result that adds an account credit balance to the success fields. Balance starts at
 * -1 and keeps that value unless something assigns it.
 */
using LorleDor.Common;
using System.Xml.Serialization;

namespace LorleDor.Gateway.v2
{
    internal class CreditReturn : SuccessReturn
    {
        private int _balance = -1;

        #region ctor

        public CreditReturn() : base()
        {
        }
        #endregion
        #region Properties
        public int Balance
        {
            get { return _balance; }
            set { _balance = value; }
        }
        #endregion
    }    
}
