/*
 * Yearly schedule that sends on the nth given weekday of a chosen month, for example the first
 * Monday of January. It reports its kind as "YW", passes the day sequence and month as numbers,
 * and writes the sequence, day, month, duration and UTC time as attributes of a child element.
 * Reading FirstDelay first moves StartDate forward to the chosen weekday and then defers to the
 * base calculation.
 */
using System;
using LorleDor.Schedule;
using System.Xml;
using System.ComponentModel;

namespace LorleDor.Schedule
{
    //Yearly recurring messages on a day within a month
    [Serializable()]
    public class YearlyDayRecurrence : YearlyRecurrence
    {
        private DaySequence _sequence = DaySequence.First;
        private DayOfWeek _day = DayOfWeek.Monday;

        [Description("the day sequence within the month")]
        [Category("Recurrence Pattern")]
        public DaySequence Sequence
        {
            get { return _sequence; }
            set { _sequence = value; }
        }

        [Description("the day of the week")]
        [Category("Recurrence Pattern")]
        public DayOfWeek Day
        {
            get { return _day; }
            set { _day = value; }
        }

        //Overrides
        internal override string Type
        {
            get { return "YW"; }
        }

        internal override int Param1
        {
            // Returns the numeric value of the DaySequence enum, not its name.
            get { return (int)_sequence; }
        }

        internal override int Param2
        {
            get { return (int)this.Month; }
        }

        /// <summary>
        /// Reading this property has a side effect: it can change StartDate. Once StartDate falls
        /// on the chosen weekday, later reads leave it as it is.
        /// </summary>
        internal override int FirstDelay
        {
            get
            {
                //Calculate the date of the first day of the message week
                if (this.StartDate.DayOfWeek.ToString() != _day.ToString())
                {
                    // Counts the days forward to the next chosen weekday: a Wednesday start (3)
                    // with Monday chosen (1) gives (7 - 3 + 1) % 7 = 5, which moves Wednesday to
                    // the following Monday.
                    int diff = ((7 - (int)this.StartDate.DayOfWeek) + (int)_day) % 7;
                    // DateTime is immutable and AddDays returns a new value, so the result is
                    // assigned back to StartDate.
                    this.StartDate = this.StartDate.AddDays(diff);
                }

                // The base calculation runs only after the adjustment, so it uses the realigned
                // StartDate.
                return base.FirstDelay;
            }
        }

        public override string ToString()
        {
            return string.Format("Message will be sent on the {0} {1} of {2} at {3:hh:mm tt}",
                _sequence.ToString(), _day.ToString(), ((MonthOfYear)this.Month).ToString(), this.SendTime);
        }

        internal override void AddToXML(ref XmlElement MessageNode)
        {

            XmlDocument doc = MessageNode.OwnerDocument;
            XmlElement YW = doc.CreateElement(this.GetType().Name);

            // Sequence and day are written as enum names, while Param1 gives the sequence as a
            // number.
            YW.Attributes.Append(doc.CreateAttribute("Sequence")).Value = this.Sequence.ToString();
            YW.Attributes.Append(doc.CreateAttribute("Day")).Value = this.Day.ToString();
            YW.Attributes.Append(doc.CreateAttribute("Month")).Value = ((MonthOfYear)this.Month).ToString();
            YW.Attributes.Append(doc.CreateAttribute("Duration")).Value = this.Duration.ToString();
            YW.Attributes.Append(doc.CreateAttribute("UTCTime")).Value = this.UTCSendTime();

            MessageNode.AppendChild(YW);

        }
    }
}
