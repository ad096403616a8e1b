using System;

namespace LorleDor.Common
{
    [Serializable()]
    public class DeliveryReport : MessageIn
	{
        #region Class Interface
        /// <summary>
        /// Return Status of Message
        /// </summary>
        [System.ComponentModel.DefaultValue(MessageDeliveryStatus.None)]
        public MessageDeliveryStatus Status
        {
            get { return _status; }
            set { _status = value; }
        }
        /// <summary>
        /// A human readable string that describes the data object.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public override string MessageText
        {
            get
            {
                // With the default status this gives "Delivery Status of Message : None".
                return String.Format("Delivery Status of Message : {0}", _status.ToString());
            }
            // The setter ignores its value, so assigning or deserializing text does not throw. The
            // text is always derived from Status.
            set
            {
                //ignore property set
            }                

        }

        #endregion
        #region Private Variables

        private MessageDeliveryStatus _status = MessageDeliveryStatus.None;

        #endregion
    }
}
