/*
 * Adds the month interval, default 1, that both monthly recurrence types report as Param2.
 */
using System;

namespace LorleDor.Schedule
{
    [Serializable()]
    public abstract class MonthlyRecurrence : Recurrence
    {
        private int _months = 1;
        public int Months
        {
            get { return _months;}
            set { _months = value;}
        }
    }
}
