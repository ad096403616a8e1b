/*
 * Describes a message repeated on a weekday at a given position within the month, such as the
 * first Monday, every Months months. It exposes the code "MW", the numeric DaySequence as Param1
 * and the interval as Param2. Before the base class computes the first delay, it moves StartDate
 * forward to the chosen weekday.
 */
using System;
using System.Xml;
using LorleDor.Utilities;
using System.ComponentModel;

namespace LorleDor.Schedule
{
    [Serializable()]
    public class MonthlyDayRecurrence : MonthlyRecurrence
    {
        private DaySequence _sequence = DaySequence.First;
        [Description("the day sequence within the month")]
        [Category("Recurrence Pattern")]
        public DaySequence Sequence
        {
            get { return _sequence; }
            set { _sequence = value; }
        }

        private DayOfWeek _day = DayOfWeek.Monday;
        [Category("Recurrence Pattern")]
        [Description("message will be sent on this day of the week")]
        public DayOfWeek Day
        {
            get { return _day; }
            set { _day = value; }
        }

        internal override string Type{ get{ return "MW"; } }
        internal override int Param1{ get{ return (int)_sequence ; } }
        internal override int Param2{get{ return Months ; } }
        internal override int FirstDelay
        {
            get
            {
                // The getter changes StartDate as well as reading it. Once StartDate has been
                // shifted, the weekday matches, so later reads leave it alone. Both sides are
                // DayOfWeek values, compared by name.
                if(StartDate.DayOfWeek.ToString() != _day.ToString())
                {
                    // Days forward to the target weekday. For example, a Wednesday (3) start with
                    // a Monday (1) target gives (7-3+1)%7 = 5.
                    int days = ((7-(int)this.StartDate.DayOfWeek) + (int)_day)%7;
                    // The modulo keeps the shift between 1 and 6 days, since equal weekdays never
                    // reach this line.
                    StartDate = StartDate.AddDays(days);
                }
                return base.FirstDelay;
            }
        }
        public override string ToString()
        {
            return string.Format("Message will be sent on the {0} {1} of every {2} month at {3:hh:mm tt}",
                _sequence.ToString(),
                _day.ToString(),
                Months==0 ? "" : SequenceText(Months),
                SendTime);
        }

        internal override void AddToXML(ref XmlElement MessageNode)
        {
            XmlDocument doc = MessageNode.OwnerDocument;
            XmlElement rec = doc.CreateElement(this.GetType().Name); //'MonthlyDayRecurrence'
            // Sequence and Day are written as enum names, not as the number that Param1 reports.
            rec.Attributes.Append(doc.CreateAttribute("Sequence")).Value = this.Sequence.ToString();
            rec.Attributes.Append(doc.CreateAttribute("Day")).Value = this.Day.ToString();
            rec.Attributes.Append(doc.CreateAttribute("Months")).Value = this.Months.ToString();
            rec.Attributes.Append(doc.CreateAttribute("Duration")).Value = this.Duration.ToString();
            rec.Attributes.Append(doc.CreateAttribute("UTCTime")).Value = this.UTCSendTime();
            MessageNode.AppendChild(rec);
        }

    }
}
