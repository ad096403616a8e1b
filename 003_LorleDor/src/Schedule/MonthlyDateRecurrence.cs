/*
 * Describes a message repeated on a fixed day number of the month every Months months. It exposes
 * the code "MD", the day as Param1 and the interval as Param2, and renders itself both as text and
 * as an XML element.
 */
using System;
using System.Xml;
using LorleDor.Utilities;

namespace LorleDor.Schedule
{
    [Serializable()]
    public class MonthlyDateRecurrence : MonthlyRecurrence
    {
        private int _date = 1;

        public int Date
        {
            get { return _date; }
            set { _date = value; }
        }

        internal override string Type{get {return "MD"; } }
        internal override int Param1{get{return _date;}  }
        internal override int Param2{ get{ return Months; } }
        public override string ToString()
        {
            // A Months value of 0 leaves the interval word empty in the text.
            return string.Format("Message will be sent on the {0} day of every {1} month at {2:hh:mm tt}", SequenceText(_date)
                , Months == 0 ? "" : SequenceText(Months)
                , SendTime);
        }

        internal override void AddToXML(ref XmlElement MessageNode)
        {
            XmlDocument doc = MessageNode.OwnerDocument;
            // The element is named after the runtime type, and the send time is written through
            // UTCSendTime rather than the local SendTime.
            XmlElement rec = doc.CreateElement(this.GetType().Name); // 'MonthlyDateRecurrence'
            rec.Attributes.Append(doc.CreateAttribute("Date")).Value = this.Date.ToString();
            rec.Attributes.Append(doc.CreateAttribute("Months")).Value = this.Months.ToString();
            rec.Attributes.Append(doc.CreateAttribute("Duration")).Value = this.Duration.ToString();
            rec.Attributes.Append(doc.CreateAttribute("UTCTime")).Value = this.UTCSendTime();
            MessageNode.AppendChild(rec);
        }

    }
}
