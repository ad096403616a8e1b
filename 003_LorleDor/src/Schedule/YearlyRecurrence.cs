/*
 * Abstract base for yearly schedules that adds only the month, which defaults to January; the
 * concrete subclasses choose the day within that month.
 */
using System;
using System.ComponentModel;

namespace LorleDor.Schedule
{
	[Serializable()]
	public abstract class YearlyRecurrence:Recurrence
	{

        private MonthOfYear _month = MonthOfYear.January;

        [Description("the month of the year")]
        [Category("Recurrence Pattern")]
        public MonthOfYear Month
        {
            get { return _month; }
            set { _month = value; }
        }

		/// <summary>
		/// Creates an instance of YearlyRecurrence
		/// </summary>
        protected YearlyRecurrence()
        {
		}

	}
}
