/*
 * Builds outgoing gateway requests and reads gateway replies for a messaging client, and holds the
 * types those steps share. A message's optional schedule supplies a type code, a first delay, a
 * duration and two numeric parameters; VoiceMessage joins these into a one-line POST string or an
 * XML element. CheckRepliesAction builds the reply-check POST and splits each response line into
 * either a delivery report or a reply message. ASyncCommand sends its events to each handler, on
 * the handler's own thread when that handler needs it, and ASyncGet uses it to run a gateway GET
 * on a background thread. NoLogger, LoggerEventArgs and CountryConverter are small helpers for
 * logging and for property-grid editing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Serialization;
using LorleDor.Common;
using LorleDor.Exceptions;
using LorleDor.Gateway;
using LorleDor.Gateway.v2;
using LorleDor.SMS;
using LorleDor.UI.Editors;

#pragma warning disable CS1591

namespace LorleDor
{
    namespace Schedule
    {
        /// <summary>
        /// Base class of Recurrence (determines type of recurrence - daily/weekly etc.)
        /// </summary>
        [XmlInclude(typeof(DailyRecurrence))]
        [XmlInclude(typeof(WeekDayRecurrence))]
        [XmlInclude(typeof(WeeklyRecurrence))]
        [XmlInclude(typeof(MonthlyRecurrence))]
        [XmlInclude(typeof(MonthlyDateRecurrence))]
        [XmlInclude(typeof(MonthlyDayRecurrence))]
        [XmlInclude(typeof(YearlyRecurrence))]
        [XmlInclude(typeof(YearlyDateRecurrence))]
        [XmlInclude(typeof(YearlyDayRecurrence))]
        public class Scheduled
        {
            [Category("Schedule Start"), Description("The date the recurrence will start.")]
            public DateTime StartDate
            {
                get { return this._startDate; }
                set { _startDate = value; }
            }

            [Category("Schedule Start"), TypeConverter(typeof(TimeConverter)), Description("The time that the message will be sent for each recurrence")]
            public TimeValue SendTime
            {
                get { return this._sendTime; }
                set { this._sendTime = value; }
            }
            /// <summary>
            /// Turns the send time into a DateTime, moves it to UTC and formats it as a short time
            /// in the current culture. ToUniversalTime treats a value that is not marked UTC as
            /// local time.
            /// </summary>
            internal string UTCSendTime() {
                System.DateTime TimeStamp = (System.DateTime)this._sendTime;
                TimeStamp = TimeStamp.ToUniversalTime();     
                return TimeStamp.ToShortTimeString();
            }

            /// <summary>
            /// "OO" marks a one-off schedule. VoiceMessage checks for this code to choose its
            /// non-recurring POST and XML forms, so subclasses must return a different code.
            /// </summary>
            internal virtual string Type
            {
                get { return "OO"; }
            }

            internal virtual int Param1
            {
                get { return 0; }
            }

            internal virtual int Param2
            {
                get { return 0; }
            }

            /// <summary>
            /// A one-off schedule adds nothing to the XML. VoiceMessage only calls this for
            /// schedules whose Type is not "OO".
            /// </summary>
            internal virtual void AddToXML(ref XmlElement MessageNode)
            {

            }

            /// <summary>
            /// StartDate defaults to midnight today. The default send time comes from
            /// TimeValue.NextHalfHour.
            /// </summary>
            private DateTime _startDate = System.DateTime.Today;
            private TimeValue _sendTime = TimeValue.NextHalfHour;

            /// <summary>
            /// Returns the whole seconds from now until StartDate plus SendTime. For example, a
            /// start of today at 14:30 read at 14:00 gives 1800. A moment that is now or already
            /// past gives 0, so the message goes at once.
            /// </summary>
            internal virtual int FirstDelay{
                get{
                    DateTime schedule = this.StartDate + this.SendTime;
                    if (DateTime.Now.CompareTo(schedule) == -1)
                        return (int)(schedule.Subtract(DateTime.Now)).TotalSeconds;
                    else
                        return 0;
                }
            }           

            public override string ToString()
            {
                return String.Format("Message will be sent on {0:d} at {1:hh:mm tt}", new object[] { this.StartDate, this.SendTime });
            }
        }

        /// <summary>
        /// Abstract class of recurring scheduling info all Recurrences must inherit from.
        /// <seealso cref="Scheduled"/>
        /// </summary>
        public abstract class Recurrence : Scheduled
        {
            /// <summary>
            /// Defaults to true, so EndDate is ignored until RecurIndefinitely is set to false.
            /// </summary>
            private bool _recurIndefinitely = true;
            private DateTime _endDate;

            [Description("Keep recurring until recurrence is deleted"), Category("Schedule End")]
            public bool RecurIndefinitely
            {
                get { return this._recurIndefinitely; }
                set { _recurIndefinitely = value; }
            }

            [Category("Schedule End"), Description("Stop the recurrence on this date")]
            public DateTime EndDate
            {
                get { return this._endDate; }
                set { _endDate = value; }
            }

            internal virtual int Duration
            {
                get
                {
                    // An indefinite recurrence is given a duration equal to the seconds from now
                    // until the same moment 100 years ahead, limited to the largest int value.
                    if (this._recurIndefinitely)
                    {
                        DateTime duration = DateTime.Now;
                        duration = duration.AddYears(100);
                                                
                        // One hundred years is at least 36,524 days, or about 3.16 billion
                        // seconds. That is always more than int.MaxValue, so this branch always
                        // returns 2147483647.
                        return (int)Math.Min(duration.Subtract(System.DateTime.Now).TotalSeconds, int.MaxValue);
                    }
                    else
                    {
                        // For a bounded recurrence, the result is the seconds left until EndDate.
                        // An end date two days ahead gives about 172800, and an end date that has
                        // passed gives 0. The subtraction reads the clock a second time.
                        DateTime now = DateTime.Now;
                        if (now.CompareTo(this.EndDate) == -1)
                        {
                            now = this.EndDate;
                            return (int)now.Subtract(System.DateTime.Now).TotalSeconds;
                        }
                        else
                            return 0;
                    }
                }
            }

            /// <summary>
            /// Builds an ordinal string from the number. A tens digit of 1 keeps "th", so 11, 12,
            /// 13 and 112 get "th", while 1, 22 and 103 become "1st", "22nd" and "103rd". Zero and
            /// negative numbers fall through to "th".
            /// </summary>
            protected string SequenceText(int Sequence)
            {
                string pattern = "th";
                if ((Sequence % 100) / 10 != 1)
                {
                    switch (Sequence % 10)
                    {
                        case 1:
                            pattern = "st";
                            break;

                        case 2:
                            pattern = "nd";
                            break;

                        case 3:
                            pattern = "rd";
                            break;
                    }
                }
                return string.Format("{0}{1}", Sequence, pattern);
            }

        } //Abstract class Recurrence

        #region DailyRecurrence
        /// <summary>
        /// Defines a daily message recurrence
        /// <seealso cref="LorleDor.Schedule.Scheduled"/>
        /// <seealso cref="LorleDor.Schedule.Recurrence"/>
        /// </summary>
        [System.Serializable]
        public class DailyRecurrence : Recurrence
        {
            /// <summary>
            /// Defaults to 0. It goes to the gateway as Param1, and the XML writes it as the Days
            /// attribute.
            /// </summary>
            private int _days;
            [Category("Recurrence Pattern"), Description("message will be sent every X number of days (eg, every 3rd day)")]
            public int Days
            {
                get { return this._days; }
                set { _days = value; }
            }

            /// <summary>
            /// "DD" is the daily type code. In VoiceMessage.PostString it is the first field of the
            /// recurring POST line.
            /// </summary>
            internal override string Type
            {
                get { return "DD"; }
            }

            internal override int Param1
            {
                get { return Days; }
            }

            internal override int Param2
            {
                get { return 0; }
            }

            public override string ToString()
            {
                return String.Format("Message will be sent every {0} days at {1:hh:mm tt}", this.Days, (DateTime)this.SendTime);
            }

            /// <summary>
            /// Adds a child element named after the runtime class, holding the day interval, the
            /// UTC send time and the Duration in seconds. Attributes.Append returns the new
            /// attribute, so each Value is set after the attribute is attached.
            /// </summary>
            internal override void AddToXML(ref XmlElement MessageNode)
            {
                XmlDocument Document = MessageNode.OwnerDocument;
                XmlElement DailyNode = Document.CreateElement(this.GetType().Name);

                DailyNode.Attributes.Append(Document.CreateAttribute("Days")).Value = this.Days.ToString();
                DailyNode.Attributes.Append(Document.CreateAttribute("UTCTime")).Value = this.UTCSendTime();

                DailyNode.Attributes.Append(Document.CreateAttribute("Duration")).Value = this.Duration.ToString();

                MessageNode.AppendChild(DailyNode);

            }
        }
        #endregion

        #region WeekDayRecurrence
        /// <summary>
        /// Defines a weekday message recurrence
        /// <seealso cref="LorleDor.Schedule.Scheduled"/>
        /// <seealso cref="LorleDor.Schedule.Recurrence"/>
        /// </summary>
        [System.Serializable]
        public class WeekDayRecurrence : Recurrence
        {
            /// <summary>
            /// No setter exists, so the mask stays Monday to Friday. Param2 sends it to the gateway
            /// as its integer value.
            /// </summary>
            private DaysOfWeekMask _days = DaysOfWeekMask.Monday | DaysOfWeekMask.Tuesday | DaysOfWeekMask.Wednesday | DaysOfWeekMask.Thursday | DaysOfWeekMask.Friday;

            internal override string Type
            {
                get { return "WW"; }
            }

            /// <summary>
            /// Param1 is fixed at 1 for weekday schedules, and Param2 carries the day mask.
            /// </summary>
            internal override int Param1
            {
                get { return 1; }
            }

            internal override int Param2
            {
                get { return (int)_days; }
            }

            public override string ToString()
            {
                return String.Format("Message will be sent every weekday at {0:hh:mm tt}", (DateTime)this.SendTime);
            }

            /// <summary>
            /// Writes only Duration and UTCTime. Unlike PostString, it does not include the day
            /// mask.
            /// </summary>
            internal override void AddToXML(ref XmlElement MessageNode)
            {
                XmlDocument Document = MessageNode.OwnerDocument;
                XmlElement WeekDayNode = Document.CreateElement(this.GetType().Name);

                WeekDayNode.Attributes.Append(Document.CreateAttribute("Duration")).Value = this.Duration.ToString();
                WeekDayNode.Attributes.Append(Document.CreateAttribute("UTCTime")).Value = this.UTCSendTime();
                MessageNode.AppendChild(WeekDayNode);

            }

        }
        #endregion

    }
}
namespace LorleDor.Diagnostics
{
    /// <summary>
    /// This logger simply raises events for each WriteLine in the code.
    /// It allows you to handle logging as per your own requirements.
    /// </summary>
    public class NoLogger : Logger
    {
        /// <summary>
        /// Drops the entry when its type compares above the static Verbosity level; otherwise the
        /// raw text goes to the WriteLog event.
        /// </summary>
        public override void WriteLine(LogEntryType Type, string Text)
        {
            if (LorleDor.Diagnostics.Logger.Verbosity < Type) return;
            RaiseWriteLog(Text);
        }

        /// <summary>
        /// Formats first and raises the event only when string.Format succeeds. If the placeholders
        /// and arguments do not match, the FormatException goes back to the caller.
        /// </summary>
        public override void WriteLine(LogEntryType Type, string Format, params object[] args)
        {
            if (LorleDor.Diagnostics.Logger.Verbosity < Type) return;
            string X = "";
            try
            {
                X = string.Format(Format, args);
                RaiseWriteLog(X);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Exceptions are logged only when Verbosity is at least Error, and the full ToString text
        /// is used, including the stack trace.
        /// </summary>
        public override void WriteException(Exception ex)
        {
            if (Verbosity < LogEntryType.Error) return;
            RaiseWriteLog(ex.ToString());
        }

        /// <summary>
        /// Reports LogType.None and an empty settings string, because this logger keeps no output
        /// target of its own.
        /// </summary>
        public override LogType Type
        {
            get { return LogType.None; }
        }
        
        public override string Settings
        {
            get { return string.Empty; }
        }
    }


    /// <summary>
    /// Carries one log line to WriteLog handlers. Only this assembly can create it, but handlers
    /// can replace Message.
    /// </summary>
    public class LoggerEventArgs : EventArgs
    {
        private string _message;

        internal LoggerEventArgs(string message)
        {
            this._message = message;
        }

        public string Message
        {
            get { return _message; }
            set { _message = value; }
        }
    }
}
namespace LorleDor.Gateway
{
    /// <summary>
    /// Base Return class for Gateway v1.1, for v2.0, use <see cref="LorleDor.Gateway.v2.SuccessReturn"/> instead.
    /// </summary>
    /// <seealso cref="LorleDor.Gateway.v2.SuccessReturn"/>
    [XmlRoot("LorleDor", Namespace = "")]
    public class Return
    {
        /// <summary>
        /// Starts at code 0 with no exception. The gateway response fills the code, message text
        /// and lines.
        /// </summary>
        private int _returnValue = 0;
        private string _returnText;
        private List<string> _returnData;

        private Account _account;
        private MessagingException _exception = null;
        
        
        /// <summary>
        /// Integer Return Code from the Gateway
        /// </summary>
        [XmlAttribute("Code")]
        internal int ReturnValue
        {
            get { return _returnValue; }
            set { _returnValue = value; }
        }

        /// <summary>
        /// String returned from the Gateway
        /// </summary>
        [XmlAttribute("Message")]
        internal string ReturnText
        {
            get { return _returnText; }
            set { _returnText = value; }
        }

        /// <summary>
        /// List of returned strings. 1 string per line.
        /// </summary>
        /// <remarks>Useful for processing error messages.</remarks>
        internal List<string> ReturnData
        {
            // Created on first access, so callers can loop over ReturnData without a null check
            // even when no lines were parsed.
            get
            {
                if (_returnData == null)
                {
                    _returnData = new List<string>();
                }
                return _returnData;
            }            
        }

        /// <summary>
        /// Account object that was used to send message to Gateway.
        /// </summary>
        internal Account AccountUsed
        {
            get { return _account; }
            set { _account = value; }
        }

        /// <summary>
        /// This should be null, unless an exception occurred in processing the Gateway's response.
        /// </summary>
        [XmlIgnore]
        internal MessagingException Exception
        {
            get { return _exception; }
            set { _exception = value; }
        }
    }
}
namespace LorleDor.Gateway.v2
{
    public class SuccessReturn : Return
    {
        /// <summary>
        /// Defaults to false. The parameterless constructor is kept alongside the one that sets a
        /// value.
        /// </summary>
        private bool _success = false;

        public SuccessReturn() { }

        public SuccessReturn(bool success)
        {
            this._success = success;
        }

        public bool Success
        {
            get { return _success; }
            set { _success = value; }
        }
    }

    internal class RepliesReturn : SuccessReturn
    {
        /// <summary>
        /// Starts as an empty list, so a response with no reply lines still gives an empty Replies
        /// collection.
        /// </summary>
        private MessageList _replies = new MessageList();
        [XmlArray]
        public MessageList Replies
        {
            get { return _replies; }
            set { _replies = value; }
        }
    }
}
namespace LorleDor.UI.Editors
{
    internal class CountryConverter : StringConverter
    {
        // Returns whether this object supports a standard set of values that can be picked from a list.
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        { return true; }

        // Returns whether the collection of standard values returned from GetStandardValues() is an exclusive list.
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        { return true; }

        // Returns a StandardValuesCollection of standard values that is a static list of countries.
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        { return new System.ComponentModel.TypeConverter.StandardValuesCollection(Common.Countries.All); }

        // Returns whether this converter can convert the object to the specified type
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        { return (sourceType == typeof(string)); }

        /// <summary>
        /// Matches the string exactly against each country's ToString text and returns the first
        /// match. List.Find returns null when nothing matches, so unknown text becomes null rather
        /// than an error.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
                return LorleDor.Common.Countries.All.Find(delegate(CountryDetails test) { return test.ToString() == value.ToString(); });
            else
                return base.ConvertFrom(context, culture, value);
        }
    }
}
namespace LorleDor.Gateway.v2
{
    /// <summary>
    /// Action which contacts the Gateway to retrieve replied messages.
    /// </summary>
    /// <seealso cref="LorleDor.Gateway.v2.Action"/>
    internal class CheckRepliesAction : Action
    {
        public override ActionTypes ActionType
        {
            get { return ActionTypes.CheckReplies; }
        }

        /// <summary>
        /// Both credentials must be non-empty before anything is built. The request is
        /// newline-separated: a header line, USER with a trailing '#', PASSWORD, VER, the
        /// CHECKREPLY2.0 command, and a lone "." that ends the request.
        /// </summary>
        internal override string GetPost(Account account)
        {

            if (string.IsNullOrEmpty(account.User) || string.IsNullOrEmpty(account.Password))
                throw new InvalidUserPassException();

            lock (objLock)
            {
                StringBuilder res = new StringBuilder();

                res.Append("m4u\n");
                res.AppendFormat("USER={0}#\n", account.User);
                res.AppendFormat("PASSWORD={0}\n", account.Password);
                res.AppendFormat("VER={0}\n", Messaging.MessageController.Version);
                res.Append("CHECKREPLY2.0\n");
                res.Append(".\n");

                return res.ToString();
            }
        }

        internal override Return ProcessResponse(string Response)
        {
            try
            {
                lock (objLock)
                {
                    // Only code 150 leads to line parsing and Success = true; any other code
                    // returns with Success false and Replies left empty.
                    RepliesReturn res = ProcessResponse<RepliesReturn>(Response);
                    if (res.ReturnValue == 150)
                    {
                        foreach (string Line in res.ReturnData)
                        {
                            // Each line loses a trailing carriage return and gains one space, so
                            // every field, including the last, ends at a space that IndexOf can
                            // find. A line needs at least three space-separated fields for the
                            // Substring calls to stay in range.
                            string Parse = Line.TrimEnd(new Char[] { '\r' }) + " ";
                            int outnum = 0;
                            string[] values = new string[] { Parse.Substring(0, Parse.IndexOf(' ')), "", "", "" };

                            int pos1 = values[0].Length + 1;
                            values[1] = Parse.Substring(pos1, Parse.IndexOf(' ', pos1) - pos1).Trim();

                            pos1 += values[1].Length + 1;
                            values[2] = Parse.Substring(pos1, Parse.IndexOf(' ', pos1) - pos1).Trim();

                            // After three fields, pos1 equals the length only when the line had
                            // exactly three fields. For example, "123 D 4" becomes "123 D 4 " with
                            // length 8, and pos1 moves 4, 6, 8, so it is read as a delivery report
                            // for message 123, Delivered, age 4.
                            pos1 += values[2].Length + 1;

                            if (pos1 == Parse.Length)
                            {
                                DeliveryReport dr = new DeliveryReport();
                                Int32.TryParse(values[2], out outnum); // Age (hrs)
                                dr.Age = outnum;

                                Int32.TryParse(values[0], out outnum); // Client ID
                                dr.MessageID = outnum;

                                // The numeric parse is only used by the default case. An unknown
                                // non-numeric status makes TryParse give 0, so the status becomes
                                // the enum value 0.
                                Int32.TryParse(values[1], out outnum); // Delivery Status

                                switch (values[1])
                                {
                                    case "P":
                                        dr.Status = MessageDeliveryStatus.Pending;
                                        break;
                                    case "D":
                                        dr.Status = MessageDeliveryStatus.Delivered;
                                        break;
                                    case "F":
                                        dr.Status = MessageDeliveryStatus.Failed;
                                        break;
                                    default:
                                        dr.Status = (MessageDeliveryStatus)outnum;
                                        break;
                                }

                                res.Replies.Add(dr);
                            }
                            else
                            {
                                // Everything after the third field is the reply text, spaces
                                // included. For example, "7 +61400 2 See you soon" gives message
                                // 7, sender "+61400", age 2 and text "See you soon".
                                values[3] = Parse.Substring(pos1).Trim();

                                SMSReply replyRes = new SMSReply();
                                Int32.TryParse(values[2], out outnum); // Age (hrs)
                                replyRes.Age = outnum;
                                Int32.TryParse(values[0], out outnum); // Client ID
                                replyRes.MessageID = outnum;
                                replyRes.PhoneNumber = values[1]; // Reply sender
                                replyRes.MessageText = values[3]; // Reply text
                                res.Replies.Add(replyRes);
                            }
                        }
                        res.Success = true;
                    }
                    else
                        res.Success = false;

                    return res;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Wraps a messaging error in an empty RepliesReturn. Success keeps its default of false,
        /// and ReturnText holds the error message.
        /// </summary>
        internal override Return ReturnException(MessagingException ex)
        {
            return new RepliesReturn() { Exception = ex, ReturnText = ex.Message };
        }

    }
}
namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Abstract class for all asynchronous commands.
    /// </summary>
    internal abstract class ASyncCommand
    {
        /// <summary>
        /// Subclasses set this when they start work and clear it when the callback finishes.
        /// </summary>
        protected internal bool _isExecuting = false;

        public abstract ActionTypes ActionType { get; }

        private IAction _action = null;

        public bool IsExecuting()
        {
            return _isExecuting;
        }

        public IAction Action
        {
            get { return _action; }
            set { _action = value; }
        }

        public event ASyncStatusEventHandler ASyncStatusChanged;

        public event ASyncCompletedEventHandler ASyncComplete;

        public event ASyncErrorEventHandler ASyncError;


        internal void RaiseStatusChanged(string message)
        {
            ASyncStatusEventHandler X;
            // The handler field is copied under the lock, so an unsubscribe that happens between
            // the null check and the call cannot leave a null delegate.
            lock (EventLock) { X = ASyncStatusChanged; }
            if (X != null)
            {
                object[] args = { this, new ASyncStatusEventArgs(message) };
                InvokeEvent(X, args);
            }
        }

        internal void RaiseComplete(Return ret, IAction action)
        {

            ASyncCompletedEventHandler X;
            lock (EventLock) { X = ASyncComplete; }
            if (X != null)
            {
                object[] args = { this, new ASyncCompletedEventArgs(ret, action) };
                InvokeEvent(X, args);
            }

        }

        internal void RaiseError(Exception ex, IAction action)
        {
            ASyncErrorEventHandler X;
            lock (EventLock) { X = ASyncError; }
            if (X != null)
            {
                object[] args = { this, new ASyncErrorEventArgs(ex, action) };
                InvokeEvent(X, args);
            }
        }

        /// <summary>
        /// Static, so one lock is shared by every command instance for reading event fields and
        /// invocation lists.
        /// </summary>
        private static readonly object EventLock = new object();
        /// <summary>
        /// Calls each handler on its own. A target that implements ISynchronizeInvoke and reports
        /// InvokeRequired, such as a Windows Forms control, gets the call queued on its own thread
        /// through BeginInvoke without waiting. Any other handler, including static methods with no
        /// target, runs at once on the raising thread through DynamicInvoke, which wraps handler
        /// exceptions in TargetInvocationException.
        /// </summary>
        private void InvokeEvent(Delegate E, object[] args)
        {
            Delegate[] handlers;
            lock (EventLock) { handlers = E.GetInvocationList(); }

            foreach (Delegate handler in handlers)
            {
                ISynchronizeInvoke invoker = handler.Target as ISynchronizeInvoke;
                if (invoker != null && invoker.InvokeRequired)
                {
                    invoker.BeginInvoke(handler, args);
                }
                else
                {
                    handler.DynamicInvoke(args);
                }
            }

        }

    }
}
namespace LorleDor.Gateway.ASync
{
    /// <summary>
    /// Asynchronous command object for performing a HttpGet()
    /// </summary>
    /// <seealso cref="LorleDor.Gateway.ASync.ASyncCommand"/>
    /// <seealso cref="Messaging.MessageController.GetFromGateway(System.String)"/>
    internal class ASyncGet : ASyncCommand
    {
        public override ActionTypes ActionType
        {
            get { return ActionTypes.HttpGet; }
        }

        private delegate Return ASyncGetDelegate(string RelativeURL);

        private string _RelativeURL;

        private ASyncGetDelegate _invoke;

        public ASyncGet(string RelativeURL)
        {
            _RelativeURL = RelativeURL;
            // Binds the delegate to the static MessageController.GetFromGateway, so Execute runs
            // that method with the stored relative URL.
            _invoke = new ASyncGetDelegate(Messaging.MessageController.GetFromGateway);
        }

        public void Execute()
        {
            // Runs the GET through the delegate's asynchronous BeginInvoke, and CallBack runs when
            // it finishes.
            _invoke.BeginInvoke(_RelativeURL, new AsyncCallback(CallBack), null);
            _isExecuting = true;
        }


        /// <summary>
        /// EndInvoke returns the gateway result or rethrows what GetFromGateway threw. Either way
        /// the flag is cleared, and then Complete or Error is raised with no action, on the thread
        /// that ran the callback.
        /// </summary>
        private void CallBack(IAsyncResult ar)
        {
            try
            {
                Return ret = _invoke.EndInvoke(ar);
                _isExecuting = false;
                RaiseComplete(ret, null);
            }
            catch (Exception ex)
            {
                _isExecuting = false;
                RaiseError(ex, null);
            }
        }
    }
}
namespace LorleDor.Common
{
    /// <summary>
    /// Abstract base class for Messages to send.
    /// </summary>
    [System.Serializable]
    public abstract class MessageOut : Message
    {
        /// <summary>
        /// Converts this Message to string to be used in the POST to the Gateway.
        /// </summary>
        /// <returns></returns>
        internal abstract string PostString();

        /// <summary>
        /// Adds Message info to an XML Document.
        /// </summary>
        internal abstract void AddToXML(ref XmlNode MessagesNode);

        private string _phoneNumber = "";

        [XmlAttribute, DisplayName("Phone Number")]
        public string PhoneNumber
        {
            get { return this._phoneNumber; }
            set { _phoneNumber = value; }
        }

        /// <summary>
        /// Keeps only the digits of PhoneNumber. For example, "+61 412-345" becomes "61412345".
        /// This form goes into the POST line.
        /// </summary>
        [Browsable(false), XmlIgnore]
        internal string PhoneNumber2
        {
            get
            {
                Regex rx = new Regex(@"[^\d]");
                return rx.Replace(_phoneNumber, "");
            }
        }

        private int _delay = 0;

        [DefaultValue(0), DisplayName("Delay"), XmlAttribute]
        public int Delay
        {
            get { return this._delay; }
            set { this._delay = value; }
        }

        private String _messageText = "";

        [DisplayName("Message Text")]
        public virtual String MessageText
        {
            get { return this._messageText; }
            set { this._messageText = value; }
        }

        /// <summary>
        /// Null means the message has no schedule. In that case PostString sends the stored Delay,
        /// and AddToXML writes no delay or schedule at all.
        /// </summary>
        private LorleDor.Schedule.Scheduled _recurring = null;

        [TypeConverter(typeof(System.ComponentModel.StringConverter)), DisplayName("Schedule")]
        public LorleDor.Schedule.Scheduled Recurring
        {
            get { return _recurring; }
            set { _recurring = value; }
        }

        private MessageDeliveryStatus _deliverystatus = MessageDeliveryStatus.None;

        /// <summary>
        /// DeliveryStatus of message. Received in ReplyChecking thread. Available in <see cref="LorleDor.SMS.SMSReply"/>
        /// </summary>
        /// <seealso cref="LorleDor.SMS.SMSReply"/>
        public MessageDeliveryStatus DeliveryStatus
        {
            get { return _deliverystatus; }
            internal set { _deliverystatus = value; }
        }

        private MessageSendingStatus _sendstatus = MessageSendingStatus.NewMessage;

        /// <summary>
        /// Sending Status of this message.
        /// </summary>
        public MessageSendingStatus SendStatus
        {
            get { return this._sendstatus; }
            internal set { this._sendstatus = value; }
        }

        /// <summary>
        /// Defaults to 0. It is internal and has no public way to be set.
        /// </summary>
        private int _batchNumber = 0;
        internal int BatchNumber
        {
            get { return this._batchNumber; }
            set { this._batchNumber = value; }
        }
    }
}
namespace LorleDor.Voice
{
    /// <summary>
    /// Sends a voice message via the gateway.
    /// </summary>
    [System.Serializable, XmlType("Voice", Namespace = "")]
    public class VoiceMessage : MessageOut
    {
        #region Constructors...

        public VoiceMessage() { }

        public VoiceMessage(string Number, string MsgText, int Delay, int MessageId)
        {
            this.PhoneNumber = Number;
            this.MessageText = MsgText;
            this.Delay = Delay;
            this.MessageID = MessageId;
        }

        /// <summary>
        /// A MessageID of -1 means no ID was given. AddToXML then leaves out the MessageID
        /// attribute, while PostString still sends -1.
        /// </summary>
        public VoiceMessage(string Number, string MsgText, int Delay)
        {
            this.PhoneNumber = Number;
            this.MessageText = MsgText;
            this.Delay = Delay;
            this.MessageID = -1;
        }

        public VoiceMessage(string Number, string MsgText)
        {
            this.PhoneNumber = Number;
            this.MessageText = MsgText;
            this.Delay = 0;
            this.MessageID = -1;
        }

        #endregion Constructors...

        /// <summary>
        /// With no schedule, for ID 5, number "+61 412", Delay 30 and text "Hi", the line is "5
        /// V61412 30 0 0 Hi".
        /// </summary>
        internal override string PostString()
        {
            // With no schedule the stored Delay is sent as it is; a one-off schedule sends
            // FirstDelay.
            if (Recurring == null || Recurring.Type == "OO")
                return string.Format("{0} V{1} {2} 0 0 {3}", MessageID, PhoneNumber2, Recurring == null ? Delay : Recurring.FirstDelay, MessageText);
            else
            {
                // Recurring schedules overwrite the stored Delay with FirstDelay before
                // formatting. A non-"OO" schedule must derive from Recurrence for the casts to
                // succeed. For example, daily every 3 days, indefinite, first delay 1800 gives "DD
                // 5 V61412 1800 2147483647 3 0 0 Hi".
                Delay = Recurring.FirstDelay;
                return string.Format("{0} {1} V{2} {3} {4} {5} {6} 0 {7}", Recurring.Type, this.MessageID, this.PhoneNumber2, this.Delay, ((LorleDor.Schedule.Recurrence)Recurring).Duration, ((LorleDor.Schedule.Recurrence)Recurring).Param1, ((LorleDor.Schedule.Recurrence)Recurring).Param2, this.MessageText);
            }
        }

        /// <summary>
        /// Creates a named attribute from the element's own document, attaches it, and sets its
        /// value in one statement.
        /// </summary>
        private void AddXMLAttrib(ref XmlElement Element, string Name, string Value)
        {
            Element.Attributes.Append(Element.OwnerDocument.CreateAttribute(Name)).Value = Value;
        }

        /// <summary>
        /// Builds a VoiceMessage element holding an optional MessageID, a PhoneNumber attribute, a
        /// MessageText child and any schedule data, then appends it to the given messages node.
        /// </summary>
        internal override void AddToXML(ref XmlNode MessagesNode)
        {
            XmlDocument Document = MessagesNode.OwnerDocument;

            XmlElement MessageNode = Document.CreateElement("VoiceMessage");
            if (this.MessageID != -1)
                this.AddXMLAttrib(ref MessageNode, "MessageID", this.MessageID.ToString());

            // The PhoneNumber attribute is written only when the stored number starts with "+".
            // Other numbers produce no phone attribute.
            if (this.PhoneNumber.StartsWith("+"))
                this.AddXMLAttrib(ref MessageNode, "PhoneNumber", this.PhoneNumber);

            XmlElement MessageText = Document.CreateElement("MessageText");
            MessageText.InnerText = this.MessageText;
            MessageNode.AppendChild(MessageText);

            if (this.Recurring != null)
            {
                if (this.Recurring.Type == "OO")
                {
                    // For a one-off schedule, Delay is overwritten with FirstDelay, and the
                    // attribute is written only when the result is non-zero. A past send time
                    // therefore writes no Delay.
                    Delay = this.Recurring.FirstDelay;
                    if (this.Delay != 0)
                        this.AddXMLAttrib(ref MessageNode, "Delay", this.Delay.ToString());
                }
                else
                {
                    // A recurring schedule adds its own child element inside MessageNode, holding
                    // its pattern, UTC time and duration.
                    this.Recurring.AddToXML(ref MessageNode);
                }
            }

            MessagesNode.AppendChild(MessageNode);

        }

    } // Class VoiceMessage
}
