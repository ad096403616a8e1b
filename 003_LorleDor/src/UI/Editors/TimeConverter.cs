/*
 * Converts between text and TimeValue for a property grid. Text is parsed as a date-time in the
 * given culture, or the current one, and only its hour and minute are kept. A TimeValue is written
 * back with the short-time pattern "t".
 */
using System;
using System.ComponentModel;
using System.Globalization;
using LorleDor.Schedule;

namespace LorleDor.UI.Editors
{
    /// <summary>
    /// Shows a TimeValue as a time of day in a property grid and reads one back from text such
    /// as "10:30 AM" or "14:05".
    /// </summary>
    internal class TimeConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string text = value as string;
            if (text == null) return base.ConvertFrom(context, culture, value);
            // NoCurrentDateDefault stops a time-only text from taking today's date. Seconds and
            // any date in the text are dropped, and text that does not parse makes DateTime.Parse
            // throw a FormatException.
            DateTime time = DateTime.Parse(text.Trim(), culture ?? CultureInfo.CurrentCulture, DateTimeStyles.NoCurrentDateDefault);
            return new TimeValue(time.Hour, time.Minute);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is TimeValue)
                return ((TimeValue)value).ToString("t", culture ?? CultureInfo.CurrentCulture);
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}
