/*
 * Turns an SMS into a v2 post line or an XML element. A message with no recurrence, or with type
 * "OO", is posted as a single send. Any other recurrence is posted in a form led by its type,
 * carrying its duration and parameters. Both paths copy the recurrence's FirstDelay into Delay as
 * a side effect.
 */
using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;
using LorleDor.Common;

namespace LorleDor.SMS
{
    /// <summary>
    /// Sends an SMS via the gateway. Validity period and delivery report start from the
    /// controller's default message settings.
    /// </summary>
    [System.Serializable, XmlType("SMS", Namespace = "")]
    public class SMSMessage : MessageOut
    {
        /// <summary>
        /// Read when each instance is built, including through the parameterless constructor
        /// XmlSerializer uses, so later changes to the settings leave existing messages unchanged.
        /// </summary>
        private ValidPeriod _validityPeriod = Messaging.MessageController.Settings.ValidityPeriod;
        private bool _deliveryReport = Messaging.MessageController.Settings.DeliveryReport;

        public SMSMessage() { }

        public SMSMessage(string Number, string MsgText, int Delay, int MessageId)
        {
            this.PhoneNumber = Number;
            this.MessageText = MsgText;
            this.Delay = Delay;
            // -1 is the "no ID yet" value; the shorter constructors pass it.
            this.MessageID = MessageId;
        }

        public SMSMessage(string Number, string MsgText, int Delay) : this(Number, MsgText, Delay, -1) { }

        public SMSMessage(string Number, string MsgText) : this(Number, MsgText, 0, -1) { }

        [XmlAttribute, DisplayName("Validity Period")]
        public ValidPeriod ValidityPeriod
        {
            get { return _validityPeriod; }
            set { _validityPeriod = value; }
        }

        [XmlAttribute, DisplayName("Delivery Report")]
        public bool DeliveryReport
        {
            get { return _deliveryReport; }
            set { _deliveryReport = value; }
        }

        /// <summary>
        /// "ID number delay validity report text"; a recurring message leads with the schedule's
        /// type and carries its duration and parameters as the voice message does.
        /// </summary>
        internal override string PostString()
        {
            // The line post sends the report flag as 1 or 0, while the XML writes bool.ToString
            // ("True"/"False").
            int report = _deliveryReport ? 1 : 0;
            // "OO" is posted as one send, using FirstDelay as its delay: e.g. "100000001
            // <PhoneNumber2> 30 <validity> 1 Hello".
            if (Recurring == null || Recurring.Type == "OO")
                return string.Format("{0} {1} {2} {3} {4} {5}", MessageID, PhoneNumber2, Recurring == null ? Delay : Recurring.FirstDelay, (int)_validityPeriod, report, MessageText);
            // Overwrites the message's Delay, so after posting it equals FirstDelay.
            Delay = Recurring.FirstDelay;
            // Throws InvalidCastException when Recurring is not a Schedule.Recurrence.
            Schedule.Recurrence r = (Schedule.Recurrence)Recurring;
            // Order is type, ID, number, delay, duration, Param1, Param2, report, text; the
            // validity period is not sent in this form.
            return string.Format("{0} {1} {2} {3} {4} {5} {6} {7} {8}", Recurring.Type, MessageID, PhoneNumber2, Delay, r.Duration, r.Param1, r.Param2, report, MessageText);
        }

        internal override void AddToXML(ref XmlNode MessagesNode)
        {
            XmlDocument Document = MessagesNode.OwnerDocument;
            XmlElement MessageNode = Document.CreateElement("SMSMessage");
            if (MessageID != -1) MessageNode.SetAttribute("MessageID", MessageID.ToString());
            MessageNode.SetAttribute("PhoneNumber", PhoneNumber);
            // The enum is written as its integer value.
            MessageNode.SetAttribute("ValidityPeriod", ((int)_validityPeriod).ToString());
            MessageNode.SetAttribute("DeliveryReport", _deliveryReport.ToString());
            XmlElement Text = Document.CreateElement("MessageText");
            Text.InnerText = MessageText;
            MessageNode.AppendChild(Text);
            if (Recurring != null)
            {
                if (Recurring.Type == "OO")
                {
                    // Same side effect as in PostString: Delay takes FirstDelay, and zero is
                    // omitted.
                    Delay = Recurring.FirstDelay;
                    if (Delay != 0) MessageNode.SetAttribute("Delay", Delay.ToString());
                }
                else Recurring.AddToXML(ref MessageNode);
            }
            else if (Delay != 0) MessageNode.SetAttribute("Delay", Delay.ToString());
            // Appended last, once the message's attributes and child elements are complete.
            MessagesNode.AppendChild(MessageNode);
        }
    }
}
