using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using LorleDor.Common;
using LorleDor.Events;
using LorleDor.Exceptions;
using LorleDor.Schedule;
using LorleDor.SMS;
using LorleDor.Voice;
using Xunit;

namespace LorleDor.Tests
{
    public class MessagingTests : IClassFixture<Raised>
    {
        private const string Mobile = "+61412345678";
        /// <summary>
        /// Settings on this controller persist from test to test. A test that changes TestMode
        /// restores it, and each StandIn resets GatewayAddress.
        /// </summary>
        private readonly Messaging _gateway = Messaging.MessageController;
        private readonly Raised _raised;

        public MessagingTests(Raised raised)
        {
            _raised = raised;
            // xUnit builds this class anew for each test, so clearing here drops events left over
            // from earlier tests.
            _raised.Clear();
        }

        private static Account Demo()
        {
            return new Account("demo", "demo123");
        }

        /// <summary>
        /// Next skips and drops any other events it passes. A MessagesNOTSent event from a refused
        /// batch is therefore lost, and the call throws a TimeoutException after 15 s.
        /// </summary>
        private MessagesSentEventArgs Send(Account account, params MessageOut[] messages)
        {
            MessageQueue batch = new MessageQueue();
            batch.AddRange(messages);
            _gateway.SendMessageBatch(batch, account);
            return _raised.Next<MessagesSentEventArgs>("MessagesSent");
        }

        [Fact]
        public void QueuedMessageIsSentAndTheCreditFalls()
        {
            using (new StandIn())
            {
                _gateway.UserAccount = Demo();
                SMSMessage message = new SMSMessage(Mobile, "Can you work Saturday 9-5?");
                int id = _gateway.AddToQueue(message);

                // The queued message goes out only on SendReceiveNow. The test expects
                // MessagesSent and then a credit check, in that order, because Next drops what it
                // passes.
                _gateway.SendReceiveNow();

                Assert.Equal(id, Assert.Single(_raised.Next<MessagesSentEventArgs>("MessagesSent").Messages).MessageID);
                Assert.Equal(MessageSendingStatus.Sent, message.SendStatus);
                // The 26-character text costs (26 + 159) / 160 = 1 credit, which takes demo from
                // 100 to 99.
                Assert.Equal(99, _raised.Next<CreditCheckedEventArgs>("CreditChecked").Balance);
                Assert.Equal(99, _gateway.UserAccount.Balance);
            }
        }

        [Fact]
        public void CheckCreditReadsTheBalance()
        {
            using (new StandIn())
            {
                Account demo = Demo();
                _gateway.CheckCredit(demo);
                Assert.Equal(100, _raised.Next<CreditCheckedEventArgs>("CreditChecked").Balance);
                Assert.Equal(100, demo.Balance);
            }
        }

        [Fact]
        public void ReplyIsReadThenConfirmed()
        {
            using (StandIn standIn = new StandIn())
            {
                Account demo = Demo();
                SMSMessage message = new SMSMessage(Mobile, "Can you work Saturday 9-5?");
                Send(demo, message);
                standIn.PutReply(Mobile, "Yes, see you then");

                MessageList inbox = new MessageList();
                Assert.True(inbox.CheckForReplies(demo));
                SMSReply reply = Assert.IsType<SMSReply>(Assert.Single(inbox));
                Assert.Equal(message.MessageID, reply.MessageID);
                Assert.Equal(Mobile, reply.PhoneNumber);
                Assert.Equal("Yes, see you then", reply.MessageText);

                // The check above marked each waiting item as sent to the client. Confirming
                // removes exactly those items, so the second check below finds none.
                _gateway.ConfirmReplies(demo);
                Assert.True(_raised.Next<RepliesConfirmedEventArgs>("RepliesConfirmed").Success);
                MessageList after = new MessageList();
                after.CheckForReplies(demo);
                Assert.Empty(after);
            }
        }

        [Fact]
        public void DeliveryReportComesBackAsDelivered()
        {
            using (new StandIn())
            {
                Account demo = Demo();
                SMSMessage message = new SMSMessage(Mobile, "Roster is out") { DeliveryReport = true };
                Send(demo, message);

                MessageList inbox = new MessageList();
                inbox.CheckForReplies(demo);
                DeliveryReport report = Assert.IsType<DeliveryReport>(Assert.Single(inbox));
                Assert.Equal(message.MessageID, report.MessageID);
                Assert.Equal(MessageDeliveryStatus.Delivered, report.Status);
            }
        }

        [Fact]
        public void AccountDetailsAreUpdated()
        {
            using (StandIn standIn = new StandIn())
            {
                Account demo = Demo();
                demo.ContactEmail = "rosters@example.test";
                demo.ContactFirstName = "Kim";
                demo.ContactLastName = "Lee";

                _gateway.UpdateUserDetails(demo);

                Assert.True(_raised.Next<DetailsUpdatedEventArgs>("DetailsUpdated").Success);
                standIn.WaitForLog(l => l.Contains("details now: rosters@example.test | +61400000001 | Kim Lee"));
            }
        }

        [Fact]
        public void NumbersAreValidatedAndCleaned()
        {
            string cleaned;
            // A local number such as 0412 345 678 is expected to become +61412345678. A number
            // already written with + only loses its spaces.
            Assert.Equal(PhoneNumberValidity.Either, _gateway.PhoneNumberIsValid("0412 345 678", out cleaned));
            Assert.Equal(Mobile, cleaned);
            Assert.Equal(PhoneNumberValidity.Either, _gateway.PhoneNumberIsValid("+64 21 123 4567", out cleaned));
            Assert.Equal("+64211234567", cleaned);
            Assert.Equal(PhoneNumberValidity.Invalid, _gateway.PhoneNumberIsValid("12345"));
        }

        [Fact]
        public void ServiceNumberOfTheOwnCountryIsInvalid()
        {
            // Countries.Australia marks +61191234 as a service number. Messaging is expected to
            // call the local form 191234 Invalid, not ServiceNo.
            Assert.Equal(PhoneNumberValidity.ServiceNo, Countries.Australia.PhoneNumberIsValid("+61191234"));
            Assert.Equal(PhoneNumberValidity.Invalid, _gateway.PhoneNumberIsValid("191234"));
        }

        [Fact]
        public void ScheduledMessageIsSentWithItsRecurrence()
        {
            using (StandIn standIn = new StandIn())
            {
                SMSMessage message = new SMSMessage(Mobile, "Timesheets are due")
                {
                    Recurring = new WeeklyRecurrence { Days = DaysOfWeekMask.Monday | DaysOfWeekMask.Wednesday, Weeks = 2 }
                };
                Send(Demo(), message);

                Assert.Equal(MessageDeliveryStatus.Scheduled, message.DeliveryStatus);
                standIn.WaitForLog(l => l.Contains("(WW 10 2)"));
                // The -? lets a negative duration still match, so the assertion reports it rather
                // than the parse.
                Assert.True(Seconds(standIn, " for (-?\\d+) s") > 0, "an indefinite recurrence is sent with a positive duration");
            }
        }

        [Theory]
        [InlineData("voice")]
        [InlineData("sms")]
        public void OneOffScheduleWaitsUntilItsTime(string kind)
        {
            using (StandIn standIn = new StandIn())
            {
                MessageOut message = kind == "voice" ? (MessageOut)new VoiceMessage(Mobile, "Shift reminder") : new SMSMessage(Mobile, "Shift reminder");
                // StartDate is midnight two days ahead, so the true delay is between 24 and 48
                // hours from now. The 12-hour bound holds at any time of day and still catches a
                // start date that was ignored (delay 0).
                message.Recurring = new Scheduled { StartDate = DateTime.Today.AddDays(2) };
                Send(Demo(), message);

                Assert.True(Seconds(standIn, " after (\\d+) s") > 12 * 3600);
            }
        }

        [Fact]
        public void MonthlyDayScheduleStartsOnItsWeekday()
        {
            using (StandIn standIn = new StandIn())
            {
                // Day is three weekdays after the start's weekday; a Friday start gives Monday.
                // The first such day is therefore start plus 3 days, which is 3 to 4 days from
                // now. The 2-day bound catches a run on the start day itself, which would be under
                // 1 day.
                DateTime start = DateTime.Today.AddDays(1);
                SMSMessage message = new SMSMessage(Mobile, "Stocktake")
                {
                    Recurring = new MonthlyDayRecurrence { StartDate = start, Day = (DayOfWeek)(((int)start.DayOfWeek + 3) % 7), Months = 1 }
                };
                Send(Demo(), message);

                Assert.True(Seconds(standIn, " after (\\d+) s") >= 2 * 86400);
            }
        }

        [Fact]
        public void AccountSavedToAFileLoadsWithItsContactDetails()
        {
            // GetTempFileName creates an empty file, so SaveSettings writes over an existing file
            // here.
            string file = Path.GetTempFileName();
            try
            {
                Account saved = Demo();
                saved.ContactEmail = "rosters@example.test";
                saved.ContactFirstName = "Kim";
                saved.ContactPhone = "+61400000001";
                Assert.True(saved.SaveSettings(file));

                Account loaded = new Account();
                Assert.True(loaded.LoadSettings(file));
                Assert.Equal("rosters@example.test", loaded.ContactEmail);
                Assert.Equal("Kim", loaded.ContactFirstName);
                Assert.Equal("+61400000001", loaded.ContactPhone);
            }
            finally
            {
                // File.Delete does not throw for a missing file, so both deletes are harmless when
                // no .bak was made.
                File.Delete(file);
                File.Delete(file + ".bak");
            }
        }

        /// <summary>The seconds the stand-in logged for the message sent, by the pattern's group.</summary>
        private static long Seconds(StandIn standIn, string pattern)
        {
            standIn.WaitForLog(l => l.Contains("  sent "));
            return long.Parse(Regex.Match(standIn.Log.First(l => l.Contains("  sent ")), pattern).Groups[1].Value);
        }

        [Theory]
        [InlineData("", "demo123")]
        [InlineData("demo", "")]
        public void EmptyUserOrPasswordRaisesInvalidUserPassBeforeAnythingIsSent(string user, string password)
        {
            using (StandIn standIn = new StandIn())
            {
                SMSMessage message = new SMSMessage(Mobile, "Can you work Saturday 9-5?");
                MessageQueue batch = new MessageQueue();
                batch.Add(message);

                // An empty user or password must be refused by the library itself. The test
                // expects ErrorThrown and then MessagesNOTSent, in that order.
                _gateway.SendMessageBatch(batch, new Account(user, password));

                Assert.IsType<InvalidUserPassException>(_raised.Next<ErrorThrownEventArgs>("ErrorThrown").Ex);
                Assert.Same(message, Assert.Single(_raised.Next<MessagesSentEventArgs>("MessagesNOTSent").Messages));
                _gateway.CheckCredit(Demo());
                Assert.Equal(100, _raised.Next<CreditCheckedEventArgs>("CreditChecked").Balance);
                standIn.WaitForLog(l => l.Contains("credits remaining"));
                Assert.Single(standIn.Log, l => l.StartsWith("POST"));
            }
        }

        [Fact]
        public void WrongPasswordMakesTestAccountFalse()
        {
            using (new StandIn())
            {
                Account account = new Account("demo", "not-the-password");
                Assert.False(_gateway.TestAccount(account));
                Assert.Equal(-1, account.Balance);
            }
        }

        [Fact]
        public void InsufficientCreditLeavesTheBatchUnsent()
        {
            using (new StandIn())
            {
                Account low = new Account("lowcredit", "low123");
                MessageQueue batch = new MessageQueue();
                batch.AddRange(new MessageOut[] { new SMSMessage(Mobile, "one"), new SMSMessage("+61412345679", "two") });

                _gateway.SendMessageBatch(batch, low);

                Assert.IsType<InsufficientCreditException>(_raised.Next<ErrorThrownEventArgs>("ErrorThrown").Ex);
                Assert.Equal(2, _raised.Next<MessagesSentEventArgs>("MessagesNOTSent").Messages.Count);
                Assert.True(batch.All(m => m.SendStatus != MessageSendingStatus.Sent));
                Assert.True(_gateway.TestAccount(low));
                Assert.Equal(1, low.Balance);
            }
        }

        [Fact]
        public void UnreachableGatewayRaisesInternetError()
        {
            // The port from FreePort has no listener, so the connection fails. GatewayAddress
            // keeps pointing there until the next StandIn.
            _gateway.Settings.GatewayAddress = "127.0.0.1:" + StandIn.FreePort();
            _gateway.CheckCredit(Demo());
            Assert.IsType<InternetErrorException>(_raised.Next<ErrorThrownEventArgs>("ErrorThrown").Ex);
        }

        [Fact]
        public void TestModeSendsNothing()
        {
            using (new StandIn())
            {
                // The controller is shared, so TestMode is reset in the finally block, whatever
                // the assertions do.
                _gateway.Settings.TestMode = true;
                try
                {
                    _gateway.CheckCredit(Demo());
                    UnrecognizedErrorException ex = Assert.IsType<UnrecognizedErrorException>(_raised.Next<ErrorThrownEventArgs>("ErrorThrown").Ex);
                    Assert.False(ex.Posted);
                }
                finally
                {
                    _gateway.Settings.TestMode = false;
                }
            }
        }
    }
}
