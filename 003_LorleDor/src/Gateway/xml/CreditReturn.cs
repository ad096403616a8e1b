/*
 * XML gateway result that carries an account credit balance, which stays 0 unless a value is
 * assigned.
 */
namespace LorleDor.Gateway.xml
{
    internal class CreditReturn : Return
    {
        private int _balance = 0;
        
        #region ctor

        internal CreditReturn() : base()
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
