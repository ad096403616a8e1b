using System.Collections.Generic;

namespace LorleDor.Common
{
    /// <summary>
    /// List of constants for quick periods entry. 
    /// Note that by design, it is not possible to set a valid period to a time point.
    /// Any time point of the day is registered as starting the next day.
    /// </summary>
    public enum ValidPeriod
    {
        /// <summary>
        /// 0 hours, 0 minutes
        /// </summary>
        Minimum = 0,
        /// <summary>
        /// 1 hour, 0 minutes
        /// </summary>
        OneHour = 11,
        /// <summary>
        /// 6 hours, 0 minutes
        /// </summary>
        SixHours = 71,
        /// <summary>
        /// 23 hours, 0 minutes.
        /// </summary>
        OneDay = 167,
        /// <summary>
        /// 3 days, 0 minutes
        /// </summary>
        ThreeDays = 169,
        /// <summary>
        /// 1 week, 0 minutes
        /// </summary>
        OneWeek = 173,
        /// <summary>
        /// 10 days, 0 minutes
        /// </summary>
        Default = 168,
        /// <summary>
        /// 10 days, 12 hours
        /// </summary>
        Maximum = 255
    }
}
