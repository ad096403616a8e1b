/*
 * Describes a weekly schedule for sending a message: which days of the week, and every how many
 * weeks. Type, Param1 and Param2 encode it as the code WW, the day flags as an integer and the
 * week interval. AddToXML writes the days, weeks, duration and UTC send time as attributes of a
 * child element, and ToString builds a readable sentence. Days defaults to Monday and Weeks to 1.
 */
using System;
using System.Xml;

namespace LorleDor.Schedule
{
    [Serializable()]
    public class WeeklyRecurrence : Recurrence
    {
        private DaysOfWeekMask _days = DaysOfWeekMask.Monday;
        private int _weeks = 1;

        /// <summary>
        /// Specifies which days of the week to send messages
        /// </summary>
        [System.ComponentModel.Category("Recurrence Pattern")]
        [System.ComponentModel.Editor(typeof(LorleDor.UI.Editors.FlagEnumUIEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [System.ComponentModel.Description("Which days to send the message on")]
        public DaysOfWeekMask Days
        {
            get { return _days; }
            set { _days = value; }
        }

        /// <summary>
        /// Specifies how many weeks before the messages are sent again
        /// </summary>
        [System.ComponentModel.Category("Recurrence Pattern")]
        [System.ComponentModel.Description("message will be sent every X number of weeks")]
        public int Weeks
        {
            get { return _weeks; }
            set { _weeks = value; }
        }

        internal override string Type 
        {
            get { return "WW"; }
        }

        internal override int Param1
        {
            // Casting the flags enum gives its combined bit value, so several selected days fit in
            // one integer.
            get { return (int)this.Days; }
        }

        internal override int Param2
        {
            get { return this.Weeks; }
        }

        #region Overrides

        /// <summary>
        /// Generated a friendly message
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // A Weeks value of 1 prints "Week", so the text reads "every Week". Other counts go
            // through SequenceText followed by " weeks".
            return string.Format("Message will be sent every {0} on {1} at {2:hh:mm tt}",
                    Weeks == 1 ? "Week" : SequenceText(Weeks) + " weeks", Days.ToString(), (DateTime)this.SendTime);
        }

        #endregion

        #region Non-Public Functions
        internal override void AddToXML(ref XmlElement MessageNode)
        {
            XmlDocument doc = MessageNode.OwnerDocument;
            // The element is named after the runtime class, here WeeklyRecurrence.
            XmlElement recurrenceNode = doc.CreateElement(this.GetType().Name);

            recurrenceNode.Attributes.Append(doc.CreateAttribute("Days")).Value = Days.ToString();
            recurrenceNode.Attributes.Append(doc.CreateAttribute("Weeks")).Value = Weeks.ToString();
            recurrenceNode.Attributes.Append(doc.CreateAttribute("Duration")).Value = this.Duration.ToString();
            recurrenceNode.Attributes.Append(doc.CreateAttribute("UTCTime")).Value = this.UTCSendTime();

            MessageNode.AppendChild(recurrenceNode);
        }

        #endregion
    }
}
