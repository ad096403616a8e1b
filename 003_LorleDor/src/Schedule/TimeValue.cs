using System;

namespace LorleDor.Schedule
{
    /// <summary>
    /// A time of day (hours and minutes) at which a scheduled message is sent. It adds to a date
    /// as a TimeSpan and casts to today's DateTime at that time.
    /// </summary>
    [Serializable()]
    public struct TimeValue : IFormattable
    {
        private int _hours;
        private int _minutes;

        public TimeValue(int hours, int minutes)
        {
            _hours = hours;
            _minutes = minutes;
        }

        public int Hours
        {
            get { return _hours; }
            set { _hours = value; }
        }

        public int Minutes
        {
            get { return _minutes; }
            set { _minutes = value; }
        }

        /// <summary>
        /// The next full or half hour from now (23:40 gives 00:00).
        /// </summary>
        public static TimeValue NextHalfHour
        {
            get
            {
                DateTime now = DateTime.Now;
                int minutes = ((now.Hour * 60 + now.Minute) / 30 + 1) * 30 % 1440;
                return new TimeValue(minutes / 60, minutes % 60);
            }
        }

        public static implicit operator TimeSpan(TimeValue value)
        {
            return new TimeSpan(value._hours, value._minutes, 0);
        }

        public static explicit operator DateTime(TimeValue value)
        {
            return DateTime.Today + (TimeSpan)value;
        }

        public override string ToString()
        {
            return ((DateTime)this).ToShortTimeString();
        }

        public string ToString(string format, IFormatProvider formatProvider)
        {
            return ((DateTime)this).ToString(format, formatProvider);
        }
    }

    /// <summary>
    /// Days of the week a weekly schedule sends on; one bit per System.DayOfWeek.
    /// </summary>
    [Flags]
    public enum DaysOfWeekMask
    {
        None = 0,
        Sunday = 1 << DayOfWeek.Sunday,
        Monday = 1 << DayOfWeek.Monday,
        Tuesday = 1 << DayOfWeek.Tuesday,
        Wednesday = 1 << DayOfWeek.Wednesday,
        Thursday = 1 << DayOfWeek.Thursday,
        Friday = 1 << DayOfWeek.Friday,
        Saturday = 1 << DayOfWeek.Saturday
    }

    /// <summary>
    /// Months, numbered from 1.
    /// </summary>
    public enum MonthOfYear
    {
        January = 1, February, March, April, May, June, July, August, September, October, November, December
    }
}
