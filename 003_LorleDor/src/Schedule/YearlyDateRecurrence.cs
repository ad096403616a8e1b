/*
 * Yearly schedule that sends on a fixed date of a chosen month. It reports its kind as "YM",
 * passes the date and the month number as its two parameters, and writes the date, month name,
 * duration and UTC send time as attributes of a child element of the message node.
 */
using System;
using LorleDor.Schedule;
using System.Xml;
using System.ComponentModel;

namespace LorleDor.Schedule
{
    //Yearly recurring messages on a specific date
    [Serializable()]
    public class YearlyDateRecurrence : YearlyRecurrence
    {

        private int _date = 1;

        [Category("Recurrence Pattern")]
        [Description("the date within the month")]
        public int Date
        {
            get { return _date; }
            set { _date = value; }
        }

        //Overrides
        internal override string Type
        {
            // A short code that, together with Param1 and Param2, identifies the recurrence
            // pattern.
            get { return "YM"; }
        }

        internal override int Param1
        {
            // Returns the stored date as it is; Date accepts any int and nothing here checks that
            // it falls inside the month.
            get { return _date; }
        }

        internal override int Param2
        {
            get { return (int)this.Month; }
        }

        public override string ToString()
        {
            return string.Format("Message will be sent every {0} of {1} at {2:hh:mm tt}",
                this.SequenceText(this.Date), ((MonthOfYear)this.Month).ToString(), this.SendTime);
        }

        internal override void AddToXML(ref XmlElement MessageNode)
        {

            XmlDocument doc = MessageNode.OwnerDocument;
            // The element is named after the runtime type, so it is "YearlyDateRecurrence" unless
            // a subclass is used.
            XmlElement YM = doc.CreateElement(this.GetType().Name);

            YM.Attributes.Append(doc.CreateAttribute("Date")).Value = this.Date.ToString();
            // The month is written as its enum name, such as "March", while Param2 gives the same
            // month as a number.
            YM.Attributes.Append(doc.CreateAttribute("Month")).Value = ((MonthOfYear)this.Month).ToString();
            YM.Attributes.Append(doc.CreateAttribute("Duration")).Value = this.Duration.ToString();
            YM.Attributes.Append(doc.CreateAttribute("UTCTime")).Value = this.UTCSendTime();

            MessageNode.AppendChild(YM);

        }
    }
}
