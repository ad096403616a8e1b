/*
 * Queues outgoing messages, talks to the gateway servers and reports every outcome through events,
 * all through the single static MessageController instance. Synchronous calls such as TestAccount
 * and TestProxy go through PostToGateway, and simple connection checks go through GetFromGateway;
 * both rotate through Settings.Servers until one answers or each configured server has had a try.
 * Asynchronous work (sending batches, checking and confirming replies, checking credit, updating
 * details) wraps an Action in an ASyncPost and tracks it in _ActiveCommands. A matching Complete
 * handler raises events for the result and usually calls CheckAutoSend, which schedules the next
 * step on one ASyncWait timer. The _firstConnectionSent/_firstConnectionReturned flags hold back
 * further reply checks, confirmations, credit checks and detail updates until the first request is
 * answered, and StopSending makes the scheduling methods wind down until
 * MessagingProcessingStopped can be raised.
 */
using System;
using System.Xml.Serialization;
using LorleDor.Common;
using LorleDor.Exceptions;
using LorleDor.Diagnostics;
using LorleDor.Gateway;
using LorleDor.Gateway.ASync;
using LorleDor.Gateway.v2;
using LorleDor.Events;
using System.Collections.Generic;
using System.Reflection;
using Action = LorleDor.Gateway.v2.Action;

namespace LorleDor
{
    /// <summary>
    /// The constructor is private, so MessageController below is the only instance created; the
    /// [field:NonSerialized] markers on each event keep subscribers out of any serialized copy of
    /// this object.
    /// </summary>
    [Serializable()]
    public class Messaging
    {
        #region Constructors
        /// <summary>
        /// Creates a new instance of the <see cref="Messaging"/> class.
        /// </summary>
        private Messaging(){ }
        #endregion

        #region Events
        [field:NonSerialized]
        public event MessagingStatusEventHandler MessagingStatusChanged;
        internal void RaiseMessagingStatusChanged(MessagingException ex)
        {
            RaiseMessagingStatusChanged(null, ex);
        }
        internal void RaiseMessagingStatusChanged(string message)
        {
            RaiseMessagingStatusChanged(message, null);
        }
        /// <summary>
        /// The delegate is read under EventLock, so a concurrent subscribe or unsubscribe cannot
        /// change it between the null check and the call. When an exception is given it takes
        /// precedence and the message text is ignored.
        /// </summary>
        private void RaiseMessagingStatusChanged(string message, MessagingException ex)
        {
            MessagingStatusEventHandler eh; lock (EventLock) eh = MessagingStatusChanged;
            if (eh != null)
            {
                object[] callargs;
                if (ex == null)
                {
                    callargs = new object[2] { this, new MessagingStatusEventArgs(message) };
                }
                else
                {
                    callargs = new object[2] { this, new MessagingStatusEventArgs(ex) };
                }
                InvokeEvent(eh, callargs);
            }
        }

        [field:NonSerialized]
        public event MessagesSentEventHandler MessagesSent;
        /// <summary>
        /// Each Raise method follows the same pattern: read the event field under EventLock, stop
        /// if nobody subscribed, then pass a {sender, args} pair to InvokeEvent.
        /// </summary>
        private void RaiseMessagesSent(MessageQueue messages)
        {
            MessagesSentEventHandler eh; lock (EventLock) eh = MessagesSent;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new MessagesSentEventArgs(messages) };
                InvokeEvent(eh, callargs);
            }
        }
        [field:NonSerialized]
        public event MessagesSentEventHandler MessagesNOTSent;
        /// <summary>
        /// Reuses MessagesSentEventHandler and MessagesSentEventArgs, so a handler tells a failed
        /// batch from a sent one only by which event it is attached to.
        /// </summary>
        private void RaiseMessagesNOTSent(MessageQueue messages)
        {
            MessagesSentEventHandler eh; lock (EventLock) eh = MessagesNOTSent;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new MessagesSentEventArgs(messages) };
                InvokeEvent(eh, callargs);
            }
        }


        [field:NonSerialized]
        public event MessagesReceivedEventHandler MessagesReceived;
        private void RaiseMessagesReceived(MessageList messages)
        {
            MessagesReceivedEventHandler eh; lock (EventLock) eh = MessagesReceived;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new MessagesReceivedEventArgs(messages) };
                InvokeEvent(eh, callargs);
            }
        }

        [field:NonSerialized]
        public event EventHandler RepliesChecked;
        private void RaiseRepliesChecked()
        {
            EventHandler eh; lock (EventLock) eh = RepliesChecked;
            if (eh != null)
            {
                // RepliesChecked carries no data; any replies found are delivered separately
                // through MessagesReceived.
                object[] callargs = new object[2] { this, EventArgs.Empty };
                InvokeEvent(eh, callargs);
            }
        }

        [field: NonSerialized]
        public event CreditCheckedEventHandler CreditChecked;
        /// <summary>
        /// The balance is the credit count reported by the gateway; CheckCreditComplete and
        /// SendMessagesComplete raise this after copying it onto the account that was used.
        /// </summary>
        private void RaiseCreditChecked(Int32 balance)
        {
            CreditCheckedEventHandler eh; lock (EventLock) eh = CreditChecked;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new CreditCheckedEventArgs(balance) };
                InvokeEvent(eh, callargs);
            }
        }

        [field: NonSerialized]
        public event DetailsUpdatedEventHandler DetailsUpdated;
        private void RaiseDetailsUpdated(bool success)
        {
            DetailsUpdatedEventHandler eh; lock (EventLock) eh = DetailsUpdated;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new DetailsUpdatedEventArgs(success) };
                InvokeEvent(eh, callargs);
            }
        }

        [field: NonSerialized]
        public event RepliesConfirmedEventHandler RepliesConfirmed;
        private void RaiseRepliesConfirmed(bool success)
        {
            RepliesConfirmedEventHandler eh; lock (EventLock) eh = RepliesConfirmed;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new RepliesConfirmedEventArgs(success) };
                InvokeEvent(eh, callargs);
            }
        }

        [field:NonSerialized]
        public event ErrorThrownEventHandler ErrorThrown;
        /// <summary>
        /// Carries any exception, not only MessagingException; CommandError and the Complete
        /// handlers use it to report failures.
        /// </summary>
        private void RaiseErrorThrown(Exception ex)
        {
            ErrorThrownEventHandler eh; lock (EventLock) eh = ErrorThrown;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new ErrorThrownEventArgs(ex) };
                InvokeEvent(eh, callargs);
            }
        }
        #endregion

        #region Invokable Methods
        /// <summary>
        /// These delegate types let CheckAutoSend bind a method by name with
        /// Delegate.CreateDelegate, which picks the parameterless overload of names such as
        /// SendMessages; a method used this way must stay void and parameterless or the binding
        /// throws at run time.
        /// </summary>
        internal delegate void CheckCreditDelegate();
        internal delegate void CheckRepliesDelegate();
        internal delegate void SendAndReceiveDelegate();
        internal delegate void SendMessagesDelegate();
        internal delegate void UpdateUserDetailsDelegate();
        #endregion

        #region Private/Protected Properties and Fields

        /// <summary>
        /// Holds the one pending ASyncWait timer, or null when none is scheduled; Wait starts a
        /// timer only while this is null and WaitComplete clears it.
        /// </summary>
        private ASyncWait _waiting;
        /// <summary>
        /// Selects the timed send-and-receive cycle in CheckAutoSend; it is assigned only through
        /// the AutoSending property, so the schedule is re-evaluated on every change.
        /// </summary>
        private bool _autosending;
        /// <summary>
        /// Every ASyncPost started and not yet completed or failed; SendMessages checks it to avoid
        /// a second send, and CheckProcessingStopped waits for it to empty.
        /// </summary>
        private List<ASyncCommand> _ActiveCommands = new List<ASyncCommand>();
        /// <summary>
        /// Per-account time of the last reply check, used to enforce the minimum gap between
        /// checks.
        /// </summary>
        private List<AccountReplyPair> _PastCheckReplies = new List<AccountReplyPair>();
        /// <summary>
        /// Set by StopSending; afterwards the scheduling and sending methods call
        /// CheckProcessingStopped instead of starting work.
        /// </summary>
        private bool _stopSending = false;
        /// <summary>
        /// Becomes true when the first reply check, confirmation, credit check or detail update is
        /// posted; until _firstConnectionReturned is also true, those four methods return without
        /// posting again.
        /// </summary>
        private bool _firstConnectionSent = false;
        /// <summary>
        /// Set by every Complete handler and by a successful TestAccount or TestProxy, opening the
        /// gate described above.
        /// </summary>
        private bool _firstConnectionReturned = false;

        /// <summary>
        /// Returns lock object for raising events (Alternative to MethodImplOptions.Synchronized)
        /// </summary>
        private static readonly object EventLock = new object();
        #endregion

        #region Public Properties and Fields

        /// <summary>
        /// Shared instance used by callers and by the completion handlers below, several of which
        /// raise their events through it; it is created with the type.
        /// </summary>
        public static readonly Messaging MessageController = new Messaging();
        /// <summary>
        /// Return the version of the API
        /// </summary>
        public string Version
        {
            get
            {
                string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                if (!string.IsNullOrEmpty(ApplicationVersionInfo))
                {
                    version = ApplicationVersionInfo + " (" + version + ")";
                }
                return version;
            }
        }

        private string _applicationVersionInfo = string.Empty;
        /// <summary>
        /// Internal, so only code in this assembly can set the prefix shown by Version; it starts
        /// empty.
        /// </summary>
        internal string ApplicationVersionInfo
        {
            get { return _applicationVersionInfo; }
            set { _applicationVersionInfo = value; }
        }
        #endregion

        #region Gateway Specific Methods/Properties
        /// <summary>
        /// Performs the specified action, posting the details to the lorledor gateway.
        /// </summary>
        /// <param name="account">The account to use.</param>
        /// <param name="action">The action.</param>
        /// <returns></returns>
        internal Return PostToGateway(Account account, Action action)
        {
            return PostToGateway(account, action, null);
        }

        /// <summary>
        /// Synchronous post with server failover: each pass takes the next server, builds the post
        /// body for the account and processes the reply. A good reply, or a failed one whose
        /// exception has Cancel set, is returned at once; other failed replies move on to the next
        /// server. Example: with 3 servers, two failing replies followed by a good one, the third
        /// reply is returned.
        /// </summary>
        internal Return PostToGateway(Account account, Action action, ProxyDetails proxy)
        {
            // A null account or action is rejected before any server is contacted.
            if (account == null) throw new ArgumentException("Invalid Argument passed", "Account");
            if (action == null) throw new ArgumentException("Invalid Argument passed", "Action");

            Boolean serversTried = false;
            // count caps the attempts at the number of configured servers; GetNextServer decides
            // which server comes next.
            int count = Settings.Servers.Count;

            do
            {
                Server connection = Settings.Servers.GetNextServer();
                // No available server is reported as MessagingServerNotFoundException rather than
                // a null return.
                if (connection == null) throw new MessagingServerNotFoundException();

                Settings.Logger.WriteLine(LogEntryType.Info, "Connecting to {0} - Secure:{1}, TimeOut:{2}", connection.Address, connection.SecureServer, connection.TimeOut.ToString());

                try
                {
                    RaiseMessagingStatusChanged("Connecting to lorledor Gateway");

                    String PostBody = "";
                    String response = "";
                    // A MessagingException while building or posting is not retried: it is tagged
                    // with the action type and turned into the action's own Return through
                    // ReturnException, so the caller gets a failed result instead of an exception.
                    try
                    {
                        PostBody = action.GetPost(account);
                        response = connection.Post(PostBody, action.ActionType, proxy);
                    }
                    catch (MessagingException ex)
                    {
                        serversTried = ex.Cancel || this.Settings.TestMode;
                        ex.ActionType = action.ActionType;
                        Return ret = action.ReturnException(ex);
                        ret.AccountUsed = account;
                        return ret;
                    }

                    if (!serversTried)
                    {
                        // ProcessResponse parses the gateway text; a Return without an Exception
                        // counts as success and ends the loop.
                        Return retVal = action.ProcessResponse(response);
                        retVal.AccountUsed = account;
                        if (retVal.Exception != null)
                        {
                            MessagingException ex = retVal.Exception;
                            retVal.Exception.ActionType = action.ActionType;
                            // Send timeouts and invalid responses are recorded on that server's
                            // Info before any retry.
                            if (ex.Code == ExceptionCodes.SendTimeOut || ex.Code == ExceptionCodes.InvalidResponse) connection.Info.TimedOut();
                            // A failure with Cancel set goes back to the caller as is instead of
                            // trying another server.
                            if (ex.Cancel) return retVal;
                        }
                        else return retVal;

                        // TestMode stops after one failed server; otherwise the loop ends when
                        // count reaches zero. Example: with Count 2, the first failure leaves 1,
                        // the second leaves 0 and the method falls through to return null.
                        serversTried = serversTried || Settings.TestMode || --count == 0;
                    }
                }
                catch (MessagingException ex)
                {
                    // Exceptions escaping the steps above are logged and rethrown to the caller; a
                    // MessagingException is first tagged with the action type so handlers know
                    // which request failed.
                    Settings.Logger.WriteException(ex);
                    ex.ActionType = action.ActionType;
                    throw ex;
                }
                catch (Exception ex)
                {
                    Settings.Logger.WriteException(ex);
                    throw ex;
                }

            } while (!serversTried);
            // Reached only when every allowed attempt failed without Cancel, or after one failure
            // in TestMode; callers must handle null.
            return null;
        }

        internal SuccessReturn GetFromGateway(String RelativeURL)
        {
            return GetFromGateway(RelativeURL, null);
        }
        /// <summary>
        /// Same failover loop as PostToGateway for a plain HTTP GET of RelativeURL, but success is
        /// judged from the reply text: it counts when ReturnText begins with "OK" or "You can
        /// successfully connect", and a status event reports the outcome either way.
        /// </summary>
        internal SuccessReturn GetFromGateway(String RelativeURL, ProxyDetails proxy)
        {
            Boolean serversTried = false;
            int count = Settings.Servers.Count;

            do
            {
                Server connection = Settings.Servers.GetNextServer();
                if (connection == null) throw new MessagingServerNotFoundException();

                try
                {
                    RaiseMessagingStatusChanged("Connecting to lorledor Gateway");
                    String response = connection.Get(RelativeURL, ActionTypes.HttpGet, proxy);
                    SuccessReturn retVal = Action.ProcessResponse<SuccessReturn>(response);
                    retVal.Success = (retVal.ReturnText.StartsWith("OK") || retVal.ReturnText.StartsWith("You can successfully connect"));
                    RaiseMessagingStatusChanged(String.Format("Connection was {0}", retVal.Success ? "Successful" : "Unsuccessful"));
                    return retVal;
                }
                catch (MessagingException ex)
                {
                    // A MessagingException moves on to the next server instead of reaching the
                    // caller; only a send timeout is recorded on the server.
                    if (ex.Code == ExceptionCodes.SendTimeOut) connection.Info.TimedOut();
                }
                catch (Exception ex)
                {
                    // Any other exception is logged and rethrown, ending the loop.
                    Settings.Logger.WriteException(ex);
                    throw ex;
                }

                // The loop ends through this counter. Example: with 2 servers both failing, count
                // goes 2 to 1 to 0 and the method returns null.
                if (--count == 0) break;

            } while (!serversTried);
            return null;
        }
        #endregion

        #region Message Queuing
        /// <summary>
        /// Adds the message to the outgoing queue.
        /// </summary>
        /// <param name="Message">The message to be sent</param>
        public int AddToQueue(MessageOut Message)
        {
            OutBox.Add(Message);
            return Message.MessageID;
        }
        /// <summary>
        /// The queue and array overloads add all messages with AddRange and, unlike the
        /// single-message form, return no IDs.
        /// </summary>
        public void AddToQueue(MessageQueue Messages)
        {
            OutBox.AddRange(Messages);
        }
        public void AddToQueue(MessageOut[] Messages)
        {
            OutBox.AddRange(Messages);
        }
        public MessageQueue RemoveFromQueue()
        {
            return OutBox.RemoveWaitingMessages();
        }
        #endregion

        #region Other Methods
        /// <summary>
        /// Checks the Users Credit Balance, and can be used to test for correct password
        /// </summary>
        /// <param name="UserAccount">The account to use.</param>
        public Boolean TestAccount(Account UserAccount)
        {
            // Runs a synchronous credit check through PostToGateway, so it blocks until a server
            // answers or all have been tried.
            Action action = new CheckCreditAction();

            CreditReturn retVal = (CreditReturn)PostToGateway(UserAccount, action);
            if (retVal != null)
            {
                // A wrong user name or password yields false instead of an exception; any other
                // gateway exception is thrown to the caller.
                if (retVal.Exception != null) if (!(retVal.Exception is InvalidUserPassException)) throw retVal.Exception;
                // The balance is copied even when Success is false.
                UserAccount.Balance = retVal.Balance;
                // A successful check also opens the _firstConnectionReturned gate used by the
                // asynchronous methods.
                if (retVal.Success) _firstConnectionReturned = true;
                return retVal.Success;
            }
            // A null result means no server gave a usable answer.
            return false;
        }
        public SuccessReturn TestProxy(ProxyDetails proxy)
        {
            return TestProxy(UserAccount, proxy);
        }
        /// <summary>
        /// Same credit check as TestAccount, but through the given proxy and without throwing on
        /// gateway exceptions; the CreditReturn is returned as is, and a null result becomes a
        /// failed SuccessReturn carrying a firewall/proxy hint.
        /// </summary>
        public SuccessReturn TestProxy(Account UserAccount, ProxyDetails proxy)
        {
            Action action = new CheckCreditAction();

            CreditReturn retVal = (CreditReturn)PostToGateway(UserAccount, action, proxy);
            if (retVal != null)
            {
                if (retVal.Success) _firstConnectionReturned = true;
                return retVal;
            }
            else return new SuccessReturn(false) { ReturnText = "ERROR: Invalid response received, please check your firewall/proxy setting" };
        }

        /// <summary>
        /// Checks to see if the international number is valid
        /// </summary>
        /// <param name="phonenumber">Phonenumber must have the international prefix.</param>
        /// <returns>0 - Invalid Number,1 - Mobile,2 - Landline,3 - Toll Free,4 - Service No,5 - Unknown</returns>
        public PhoneNumberValidity PhoneNumberIsValid(String phonenumber)
        {
            String cleaned = "";
            return PhoneNumberIsValid(phonenumber, out cleaned);
        }
        /// <summary>
        /// Validation first uses the user's own country; if that fails, the number is tried against
        /// the country its prefix matches. Example: a number the user's country accepts as Mobile
        /// returns Mobile at once, while an invalid one whose prefix belongs to another country is
        /// cleaned with that country's rules and validated with the extra true argument.
        /// </summary>
        public PhoneNumberValidity PhoneNumberIsValid(String phonenumber, out String cleaned)
        {
            CountryDetails country = UserAccount.Country;
            // cleaned is assigned even when the number turns out invalid, so callers get the
            // cleaned text either way.
            cleaned = country.CleanPhoneNumber(phonenumber);
            PhoneNumberValidity num = country.PhoneNumberIsValid(cleaned);
            // Service numbers are reported as Invalid for the user's own country.
            if (num == PhoneNumberValidity.ServiceNo) return PhoneNumberValidity.Invalid;
            if (num != PhoneNumberValidity.Invalid) return num;

            //No country is then checking other countries to see if number is international
            country = Countries.CountryOfPhoneNumber(phonenumber);
            // A match on the user's own prefix is skipped, since that country already rejected the
            // number, so the result stays Invalid.
            if (country != null && country.Prefix != UserAccount.Country.Prefix)
            {
                cleaned = country.CleanPhoneNumber(phonenumber);
                return country.PhoneNumberIsValid(cleaned, true);
            }

            //If it gets here, return invalid
            return PhoneNumberValidity.Invalid;
        }
        #endregion

        #region Public Properties/Fields
        /// <summary>
        /// OutBox is marked for XML array serialization; AddToQueue fills it and SendMessages draws
        /// batches from it.
        /// </summary>
        [XmlArray()]
        internal MessageQueue OutBox
        {
            get { return _outBox; }
            set { _outBox = value; }
        }
        private MessageQueue _outBox = new MessageQueue();

        [XmlArray()]
        internal MessageList InBox
        {
            get { return _inBox; }
            set { _inBox = value; }
        }
        private MessageList _inBox = new MessageList();
        
        /// <summary>
        /// Supplies the server list, logger, batch size, wait times and the AutoConfirm and
        /// TestMode flags read throughout this class; the value is read again on each request.
        /// </summary>
        public ServerSettings Settings
        {
            get { return _settings; }
            set { _settings = value; }
        }
        private ServerSettings _settings = new ServerSettings();
        /// <summary>
        /// The account used by every overload without an Account argument; its user name also keys
        /// the reply-check times.
        /// </summary>
        public Account UserAccount
        {
            get { return _userAccount; }
            set { _userAccount = value; }
        }
        private Account _userAccount = new Account();
        #endregion

        #region Waiting, Sending, Receiving, Confirming methods

        /// <summary>
        /// Schedules RunOnComplete to run once after T. Only one timer can exist: a call while
        /// _waiting is set is ignored, so the earlier schedule wins.
        /// </summary>
        private void Wait(TimeSpan T, Delegate RunOnComplete, params Object[] args)
        {
            if (_stopSending) CheckProcessingStopped();
            else
            {
                if (_waiting == null)
                {
                    _waiting = new ASyncWait(T, RunOnComplete, args);
                    // The handler is attached before Execute, so it is in place before the timer
                    // starts.
                    _waiting.ASyncComplete += new ASyncCompletedEventHandler(WaitComplete);
                    _waiting.Execute();
                }
            }
        }
        /// <summary>
        /// Runs the scheduled call, then clears _waiting and lets CheckAutoSend plan the next step.
        /// _waiting is cleared only after the call returns, so a Wait requested from inside it is
        /// dropped and the following CheckAutoSend covers that; when stopping, the call is skipped
        /// and _waiting is left set.
        /// </summary>
        internal void WaitComplete(object sender, ASyncCompletedEventArgs e)
        {
            if (_stopSending) CheckProcessingStopped();
            else
            {
                _waiting.RunOnComplete.DynamicInvoke(_waiting.Args);
                _waiting = null;
                CheckAutoSend();
            }
        }
        

        /// <summary>
        /// Sets/Gets whether the Messaging API runs a timer so it will
        /// check for new messages and
        /// </summary>
        public Boolean AutoSending
        {
            get { return _autosending; }
            // Setting the flag re-evaluates the schedule at once, which posts a credit check if
            // nothing has been sent yet.
            set { _autosending = value; CheckAutoSend(); }
        }

        /// <summary>
        /// Decides the next step after any setting change or completion. Before the first request,
        /// both modes start with CheckCredit. After it, manual mode polls SendMessages every 20
        /// seconds, and auto mode waits until AutoSendWaitTime has passed since the last reply
        /// check before running SendAndReceiveMessages.
        /// </summary>
        private void CheckAutoSend()
        {
            if (_stopSending) CheckProcessingStopped();
            else
            {
                if (!_autosending)
                {
                    if (!_firstConnectionSent) CheckCredit();
                    else
                    {
                        if (_waiting == null)
                        {
                            Delegate call = Delegate.CreateDelegate(typeof(SendMessagesDelegate), this, "SendMessages");
                            Wait(new TimeSpan(0, 0, 20), call);
                        }
                    }
                }
                else
                {
                    TimeSpan toWait;
                    DateTime runtime = GetLastCheckReplyTime();
                    runtime = runtime.Add(Settings.AutoSendWaitTime);
                    // Example: last check at 10:00:00, AutoSendWaitTime 60 s and now 10:00:45 give
                    // toWait 15 s. With no earlier check for this user the base is
                    // DateTime.MinValue, so toWait is hugely negative.
                    toWait = runtime.Subtract(DateTime.Now);

                    if (!_firstConnectionSent)
                    {
                        CheckCredit();
                    }
                    else if ((toWait.TotalSeconds <= 0) && (!_firstConnectionReturned))
                    {
                        SendAndReceiveMessages();
                    }
                    else if (_waiting == null)
                    {
                        // Otherwise the send-and-receive is scheduled after toWait, unless a timer
                        // is already pending.
                        Delegate call = Delegate.CreateDelegate(typeof(SendAndReceiveDelegate), this, "SendAndReceiveMessages");
                        Wait(toWait, call);
                    }
                }
            }
        }

        /// <summary>
        /// Manual trigger that respects the minimum gap between reply checks. When the gap is over,
        /// before any request it sends if messages are ready and otherwise checks replies; after a
        /// reply has come back it sends and receives; while the first request is unanswered it does
        /// nothing. Inside the gap, ready messages are sent only after a reply has come back.
        /// </summary>
        public void SendReceiveNow()
        {
            if (_stopSending) CheckProcessingStopped();
            else
            {
                if (GetCheckReplyTimeToWait().TotalSeconds <= 0)
                {
                    if (!_firstConnectionSent)
                    {
                        if (OutBox.ReadyToSend() > 0)
                        {
                            SendMessages();
                        }
                        else
                        {
                            CheckReplies();
                        }
                    }
                    else if (_firstConnectionReturned)
                    {
                        SendAndReceiveMessages();
                    }
                }
                else
                {
                    if (OutBox.ReadyToSend() > 0 && _firstConnectionReturned)
                    {
                        SendMessages();
                    }
                }
            }
        }

        /// <summary>
        /// Counts CheckReplies calls so the reply-time list is pruned on every 20th call.
        /// </summary>
        private int _CheckRepliesCounter = 0;
        internal void PrunePastReplyChecks()
        {
            // Drops accounts whose last check is at least MinWaitTime ago; for
            // GetCheckReplyTimeToWait such entries give a zero wait anyway. Example: MinWaitTime
            // 30 s, check at 10:00:00, now 10:00:31, so the entry is removed.
            _PastCheckReplies.RemoveAll(pair => pair.LastCheckReply.Add(Settings.MinWaitTime).Subtract(DateTime.Now).TotalSeconds <= 0);
        }
        internal DateTime GetLastCheckReplyTime()
        {
            AccountReplyPair pair = _PastCheckReplies.Find(p => p.AccountName == UserAccount.User);
            // An entry whose AccountName is null or empty means no earlier check, returned as
            // DateTime.MinValue.
            if (String.IsNullOrEmpty(pair.AccountName))
            {
                return DateTime.MinValue;
            }
            return pair.LastCheckReply;
        }
        /// <summary>
        /// Time left before the next reply check is allowed, never negative. Example: last check
        /// 10:00:00, MinWaitTime 30 s, now 10:00:20 gives 10 s; at 10:00:40 the -10 s is clamped to
        /// zero. No earlier check gives zero.
        /// </summary>
        internal TimeSpan GetCheckReplyTimeToWait()
        {
            AccountReplyPair pair = _PastCheckReplies.Find(p => p.AccountName == UserAccount.User);
            TimeSpan span = GetLastCheckReplyTime().Add(Settings.MinWaitTime).Subtract(DateTime.Now);
            if (span.TotalSeconds <= 0) span = new TimeSpan(0);
            return span;
        }
        internal void UpdateCheckReplyForCurrentAccount()
        {
            // Replaces rather than adds, so this method keeps at most one entry per user name,
            // stamped with the current time.
            _PastCheckReplies.RemoveAll(p => p.AccountName == UserAccount.User);
            AccountReplyPair pair = new AccountReplyPair();
            pair.AccountName = UserAccount.User;
            pair.LastCheckReply = DateTime.Now;
            _PastCheckReplies.Add(pair);
        }

        /// <summary>
        /// Both requests start without waiting for each other, as two independent ASyncPost
        /// commands; nothing happens until the first request has been answered.
        /// </summary>
        internal void SendAndReceiveMessages()
        {
            if (_stopSending) CheckProcessingStopped();
            else
            {
                if (_firstConnectionReturned)
                {
                    SendMessages();
                    CheckReplies();
                }
            }
        }
        
        internal void SendMessages()
        {
            SendMessages(UserAccount);
        }
        /// <summary>
        /// This path never starts a second send while one is active: if a SendMessages command is
        /// listed, no new batch is taken and only a missing timer is restored.
        /// </summary>
        internal void SendMessages(Account acc)
        {
            if (_stopSending) CheckProcessingStopped();
            else
            {
                Boolean found = false;
                foreach (ASyncCommand command in _ActiveCommands)
                {
                    if (command.ActionType == ActionTypes.SendMessages)
                    {
                        found = true;
                    }
                }

                if (found)
                {
                    if (_waiting == null)
                    {
                        //This is a just in case step, it should never actually be called
                        CheckAutoSend();
                    }
                }
                else
                {
                    // Takes the next batch from OutBox using Settings.BatchSize; an empty batch
                    // starts nothing and schedules nothing.
                    MessageQueue batch = OutBox.GetMessageBatch(Settings.BatchSize);
                    if (batch.Count > 0)
                    {
                        SendMessagesAction action = new SendMessagesAction(batch);
                        ASyncPost command = new ASyncPost(acc, action);
                        // The command is listed before Execute, so a completion or error raised
                        // from Execute finds it to remove and CheckProcessingStopped counts it as
                        // in flight.
                        _ActiveCommands.Add(command);
                        command.ASyncComplete += new ASyncCompletedEventHandler(SendMessagesComplete);
                        command.ASyncError += new ASyncErrorEventHandler(CommandError);
                        command.ASyncStatusChanged += new ASyncStatusEventHandler(CommandStatusChanged);
                        command.Execute();
                    }
                }
            }
        }
        /// <summary>
        /// Runs when a send post finishes: removes the command, opens the first-connection gate and
        /// reports the outcome.
        /// </summary>
        internal void SendMessagesComplete(object sender, ASyncCompletedEventArgs e)
        {
            _ActiveCommands.Remove((ASyncCommand)sender);
            _firstConnectionReturned = true;

            SentMessagesReturn retVal = (SentMessagesReturn)e.Return;
            if (retVal != null)
            {
                if (retVal.Success)
                {
                    MessageController.RaiseMessagingStatusChanged("Messages Sent Successfully");
                    RaiseMessagesSent(retVal.SentItems);
                    // The balance returned with the send is stored on the account that was used,
                    // which may differ from UserAccount, and announced through CreditChecked.
                    retVal.AccountUsed.Balance = retVal.Balance;
                    RaiseCreditChecked(retVal.Balance);
                }
                else
                {
                    if (retVal.Exception != null) MessageController.RaiseErrorThrown(retVal.Exception);
                    else MessageController.RaiseMessagingStatusChanged(retVal.ReturnText);
                    // The same SentItems list is reported through MessagesNOTSent on failure.
                    RaiseMessagesNOTSent(retVal.SentItems);
                }
            }
            // Runs even when the result is null, which keeps the send cycle going.
            CheckAutoSend();
        }
        public Boolean SendMessageBatch(MessageQueue batch)
        {
            return SendMessageBatch(batch, UserAccount);
        }
        /// <summary>
        /// Sends a caller-supplied batch directly, bypassing OutBox and the single-send check in
        /// SendMessages; its completion goes through SendMessagesComplete like a queued batch.
        /// </summary>
        public Boolean SendMessageBatch(MessageQueue batch, Account acc)
        {
            if (_stopSending)
            {
                CheckProcessingStopped();
                return false;
            }
            else
            {
                if (batch.Count > 0)
                {
                    SendMessagesAction action = new SendMessagesAction(batch);
                    ASyncPost command = new ASyncPost(acc, action);
                    _ActiveCommands.Add(command);
                    command.ASyncComplete += new ASyncCompletedEventHandler(SendMessagesComplete);
                    command.ASyncError += new ASyncErrorEventHandler(CommandError);
                    command.ASyncStatusChanged += new ASyncStatusEventHandler(CommandStatusChanged);
                    command.Execute();
                }
                // true means the request was started, or the batch was empty, not that the
                // messages were delivered; false is returned only when stopping.
                return true;
            }
        }

        /// <summary>
        /// The counter advances even if CheckReplies(acc) returns early.
        /// </summary>
        internal void CheckReplies()
        {
            CheckReplies(UserAccount);
            _CheckRepliesCounter++;
            if (_CheckRepliesCounter >= 20)
            {
                _CheckRepliesCounter = 0;
                PrunePastReplyChecks();
            }
        }
        internal void CheckReplies(Account acc)
        {
            // While the first request is still unanswered, further reply checks are dropped rather
            // than queued.
            if (_firstConnectionSent && !_firstConnectionReturned) return;
            if (_stopSending) CheckProcessingStopped();
            else
            {
                _firstConnectionSent = true;
                
                CheckRepliesAction action = new CheckRepliesAction();
                ASyncPost command = new ASyncPost(acc, action);
                _ActiveCommands.Add(command);
                command.ASyncComplete += new ASyncCompletedEventHandler(CheckRepliesComplete);
                command.ASyncError += new ASyncErrorEventHandler(CommandError);
                command.ASyncStatusChanged += new ASyncStatusEventHandler(CommandStatusChanged);
                command.Execute();
                
                // The check time is stamped on UserAccount's name whichever account was passed,
                // and when the request starts rather than when it returns.
                UpdateCheckReplyForCurrentAccount();
            }
        }
        /// <summary>
        /// RepliesChecked is raised first, even if the result is null or failed.
        /// </summary>
        internal void CheckRepliesComplete(object sender, ASyncCompletedEventArgs e)
        {
            _ActiveCommands.Remove((ASyncCommand)sender);
            _firstConnectionReturned = true;
            RaiseRepliesChecked();

            RepliesReturn retVal = (RepliesReturn)e.Return;
            if (retVal != null)
            {
                if (retVal.Success)
                {
                    if (retVal.Replies.Count > 0)
                    {
                        // Example: 1 reply gives "1 New Message Received" and 3 give "3 New
                        // Messages Received".
                        MessageController.RaiseMessagingStatusChanged(String.Format("{0} New Message{1} Received", retVal.Replies.Count, retVal.Replies.Count > 1 ? "s" : ""));
                        RaiseMessagesReceived(retVal.Replies);
                        // With AutoConfirm, confirmation is posted right after the replies are
                        // handed out; the gate is already open because _firstConnectionReturned
                        // was just set.
                        if (Settings.AutoConfirm) ConfirmReplies();
                    }
                    else
                    {
                        MessageController.RaiseMessagingStatusChanged("No New Messages");
                    }
                }
                else
                {
                    if (retVal.Exception != null) MessageController.RaiseErrorThrown(retVal.Exception);
                    else MessageController.RaiseMessagingStatusChanged(retVal.ReturnText);
                }
            }
            // Reschedules whatever the result was, so the auto-send cycle continues.
            CheckAutoSend();
        }

        public void ConfirmReplies()
        {
            ConfirmReplies(UserAccount);
        }
        /// <summary>
        /// Same gate and stop checks as CheckReplies, but no reply-check time is recorded.
        /// </summary>
        public void ConfirmReplies(Account acc)
        {
            if (_firstConnectionSent && !_firstConnectionReturned) return;
            if (_stopSending) CheckProcessingStopped();
            else
            {
                _firstConnectionSent = true;
                ConfirmRepliesAction action = new ConfirmRepliesAction();
                ASyncPost command = new ASyncPost(acc, action);
                _ActiveCommands.Add(command);
                command.ASyncComplete += new ASyncCompletedEventHandler(ConfirmRepliesComplete);
                command.ASyncError += new ASyncErrorEventHandler(CommandError);
                command.ASyncStatusChanged += new ASyncStatusEventHandler(CommandStatusChanged);
                command.Execute();
            }
        }
        /// <summary>
        /// Unlike the send, reply and credit handlers this one does not call CheckAutoSend, so
        /// confirmation starts no next step; RepliesConfirmed reports the outcome whenever a result
        /// exists.
        /// </summary>
        internal void ConfirmRepliesComplete(object sender, ASyncCompletedEventArgs e)
        {
            _firstConnectionReturned = true;
            _ActiveCommands.Remove((ASyncCommand)sender);

            SuccessReturn retVal = (SuccessReturn)e.Return;
            if (retVal != null)
            {
                if (retVal.Success) MessageController.RaiseMessagingStatusChanged("Replies Confirmed OK");
                else if (retVal.Exception != null) MessageController.RaiseErrorThrown(retVal.Exception);
                else MessageController.RaiseMessagingStatusChanged(retVal.ReturnText);
                MessageController.RaiseRepliesConfirmed(retVal.Success);
            }
        }

        public void CheckCredit()
        {
            CheckCredit(UserAccount);
        }
        /// <summary>
        /// Asynchronous credit check; it is also the first request CheckAutoSend posts, so its
        /// answer opens the gate for the other requests.
        /// </summary>
        public void CheckCredit(Account acc)
        {
            if (_firstConnectionSent && !_firstConnectionReturned) return;
            if (_stopSending) CheckProcessingStopped();
            else
            {
                _firstConnectionSent = true;
                CheckCreditAction action = new CheckCreditAction();
                ASyncPost command = new ASyncPost(acc, action);
                _ActiveCommands.Add(command);
                command.ASyncComplete += new ASyncCompletedEventHandler(CheckCreditComplete);
                command.ASyncError += new ASyncErrorEventHandler(CommandError);
                command.ASyncStatusChanged += new ASyncStatusEventHandler(CommandStatusChanged);
                command.Execute();
            }
        }
        internal void CheckCreditComplete(object sender, ASyncCompletedEventArgs e)
        {
            _ActiveCommands.Remove((ASyncCommand)sender);
            _firstConnectionReturned = true;

            CreditReturn retVal = (CreditReturn)e.Return;
            if (retVal != null)
            {
                if (retVal.Success)
                {
                    MessageController.RaiseMessagingStatusChanged(String.Format("Current Credit Balance : {0} Messages", retVal.Balance));
                    retVal.AccountUsed.Balance = retVal.Balance;
                    RaiseCreditChecked(retVal.Balance);
                }
                else
                {
                    if (retVal.Exception != null) MessageController.RaiseErrorThrown(retVal.Exception);
                    else MessageController.RaiseMessagingStatusChanged(retVal.ReturnText);
                }
            }
            // After the first credit check this starts the 20-second send poll or the timed
            // send-and-receive, depending on AutoSending.
            CheckAutoSend();
        }

        public void UpdateUserDetails()
        {
            UpdateUserDetails(UserAccount);
        }
        public void UpdateUserDetails(Account acc)
        {
            if (_firstConnectionSent && !_firstConnectionReturned) return;
            if (_stopSending) CheckProcessingStopped();
            else
            {
                _firstConnectionSent = true;
                UpdateUserDetailsAction action = new UpdateUserDetailsAction();
                ASyncPost command = new ASyncPost(acc, action);
                _ActiveCommands.Add(command);
                command.ASyncComplete += new ASyncCompletedEventHandler(UpdateUserDetailsComplete);
                command.ASyncError += new ASyncErrorEventHandler(CommandError);
                command.ASyncStatusChanged += new ASyncStatusEventHandler(CommandStatusChanged);
                command.Execute();
            }
        }
        /// <summary>
        /// Like ConfirmRepliesComplete this does not reschedule; any failure text or exception is
        /// raised first, then DetailsUpdated reports success or failure.
        /// </summary>
        internal void UpdateUserDetailsComplete(object sender, ASyncCompletedEventArgs e)
        {
            _ActiveCommands.Remove((ASyncCommand)sender);
            _firstConnectionReturned = true;
            
            SuccessReturn retVal = (SuccessReturn)e.Return;
            if (retVal != null)
            {
                if (!retVal.Success)
                    if (retVal.Exception != null) MessageController.RaiseErrorThrown(retVal.Exception);
                    else MessageController.RaiseMessagingStatusChanged(retVal.ReturnText);

                MessageController.RaiseDetailsUpdated(retVal.Success);
            }
        }
        
        /// <summary>
        /// Generic completion handler that checks for a pending stop itself before rescheduling.
        /// </summary>
        internal void CommandComplete(object sender, ASyncCompletedEventArgs e)
        {
            _ActiveCommands.Remove((ASyncCommand)sender);
            _firstConnectionReturned = true;
            if (!CheckProcessingStopped()) CheckAutoSend();
        }
        /// <summary>
        /// A failed command is removed and reported, but _firstConnectionReturned is left
        /// unchanged.
        /// </summary>
        internal void CommandError(object sender, ASyncErrorEventArgs e)
        {
            _ActiveCommands.Remove((ASyncCommand)sender);
            RaiseErrorThrown(e.Ex); 
            // CheckProcessingStopped raises MessagingProcessingStopped when this was the last
            // command during a stop; otherwise the schedule continues.
            if (!CheckProcessingStopped()) CheckAutoSend();
        }
        internal void CommandStatusChanged(object sender, ASyncStatusEventArgs e)
        {
            // Forwards the command's progress text as a MessagingStatusChanged event.
            RaiseMessagingStatusChanged(e.Message); 
        }
        #endregion

        #region Invoking Methods
        /// <summary>
        /// Calls each subscriber separately. A subscriber whose target implements
        /// ISynchronizeInvoke and reports InvokeRequired, such as a Windows Forms control on
        /// another thread, has the call queued with BeginInvoke without blocking; others run on the
        /// current thread through DynamicInvoke. An exception thrown while calling one subscriber
        /// is logged and does not stop the rest.
        /// </summary>
        private void InvokeEvent(Delegate E, Object[] args)
        {
            Delegate[] invokeList;
            lock (EventLock)
            {
                // The invocation list is copied under the lock and the handlers are called outside
                // it, so the lock is not held while they run.
                invokeList = E.GetInvocationList();
            }
            foreach (Delegate receiver in invokeList)
            {
                try
                {
                    System.ComponentModel.ISynchronizeInvoke syncInvoke = receiver.Target as System.ComponentModel.ISynchronizeInvoke;
                    if (syncInvoke != null && syncInvoke.InvokeRequired)
                        syncInvoke.BeginInvoke(receiver, args);
                    else
                        receiver.DynamicInvoke(args);
                }
                catch (Exception ex)
                {
                    Messaging.MessageController.Settings.Logger.WriteException(ex);
                }
            }
        }
        #endregion


        #region Canceling
        /// <summary>
        /// Requests a stop, after which new work is refused. A pending timer is cancelled; with no
        /// timer the stop is checked at once, raising MessagingProcessingStopped immediately if no
        /// command is in flight, or later when a rescheduling handler finds the list empty.
        /// </summary>
        public void StopSending()
        {
            _stopSending = true;
            if (_waiting != null) _waiting.Cancel();
            else CheckProcessingStopped();
        }
        public Boolean StoppingProcesses
        {
            get { return _stopSending; }
        }
        /// <summary>
        /// Returns true and raises the stopped event only when a stop was requested and no command
        /// is in flight; each such call raises the event again.
        /// </summary>
        private Boolean CheckProcessingStopped()
        {
            if (_stopSending && _ActiveCommands.Count == 0)
            {
                RaiseMessagingProcessingStopped();
                return true;
            }
            else
            {
                return false;
            }
        }
        [field: NonSerialized]
        public event EventHandler MessagingProcessingStopped;
        internal void RaiseMessagingProcessingStopped()
        {
            EventHandler eh; lock (EventLock) eh = MessagingProcessingStopped;
            if (eh != null)
            {
                object[] callargs = new object[2] { this, new EventArgs() };
                InvokeEvent(eh, callargs);
            }
        }
        #endregion
    }
}
