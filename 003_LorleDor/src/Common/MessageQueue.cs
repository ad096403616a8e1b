using System;
using System.Collections.Generic;
using static LorleDor.Messaging;

namespace LorleDor.Common
{
    /// <summary>
    /// Collection of messages to be sent by MessageHandler, can also be used as a 
    /// very simple batching tool
    /// </summary>
    [Serializable()]
    public class MessageQueue : List<MessageOut>
    {

        //Constructors
        public MessageQueue()
        {
        }

        /// <summary>
        /// Copies the entries into a fresh queue whose Batch is -1, without going through Add, so
        /// no IDs are assigned.
        /// </summary>
        internal MessageQueue(List<MessageOut> fromPredicate)
        {
            base.AddRange(fromPredicate);
        }

        //public methods

        /// <summary>
        /// Allow us to trap adding the messages so we
        /// generate message ID's.  Backwards compatible old
        /// messages will come back with an ID of -1.
        /// Adding newer messages will overwrite them all
        /// </summary>
        /// <param name="Message"></param>
        public new void Add(MessageOut Message)
        {
            //set the message ID
            if (Message.MessageID == -1) Message.MessageID = Messaging.MessageController.Settings.NextMessageID();
            else Messaging.MessageController.Settings.LastID = Message.MessageID;
            //send it too the base list
            base.Add(Message);
            //if the message is a new message, set it as being in the
            //queue awaiting sending
            if (Message.SendStatus == MessageSendingStatus.NewMessage) Message.SendStatus = MessageSendingStatus.InQueue;
        }

        /// <summary>
        /// Adds a collection to the queue
        /// </summary>        
        public new void AddRange(IEnumerable<MessageOut> Messages)
        {
            //Lock this so no one pops in and pulls the messages out on us while we are adding them.
            lock (batchLock)
            {
                // Each item goes through the new Add so that IDs and status are applied. Add
                // itself does not take the lock.
                foreach (MessageOut o in Messages)
                {
                    this.Add(o);
                }
            }
        }

        public new MessageQueue FindAll(Predicate<MessageOut> match)
        {
            // Returns a new MessageQueue, so callers get an object with its own Batch field while
            // the messages themselves are shared.
            return new MessageQueue(base.FindAll(match));
        }

        public new MessageQueue GetRange(int index, int count)
        {
            return new MessageQueue(base.GetRange(index, count));
        }

        /// <summary>
        /// Takes up to BatchSize unbatched messages (BatchNumber 0), stamps them with a fresh batch
        /// number and returns them. Returns an empty queue when none are waiting. A negative
        /// BatchSize makes GetRange throw.
        /// </summary>
        public MessageQueue GetMessageBatch(int BatchSize)
        {

            lock (batchLock)
            {
                //Create a new batch
                MessageQueue batch;

                //Pull a batch of un-batched messages "batch number = 0" Limiting by size of array
                batch = this.FindAll(delegate(MessageOut test) { return test.BatchNumber == 0; });

                //Force the batch be less than or equal to Batchsize
                if (batch.Count > BatchSize) batch = batch.GetRange(0, BatchSize);

                if (batch.Count > 0)
                {

                    // The batch is always a new queue, so Batch is -1 here and a number is always
                    // drawn.
                    if (batch.Batch == -1) batch.Batch = NextBatchNumber;

                    //set sending order
                    batch.ForEach(delegate(MessageOut item) { item.BatchNumber = batch.Batch; });
                }

                return batch;
            }
        }

        //internal methods

        internal int ReadyToSend()
        {
            return this.FindAll(delegate(MessageOut test) { return test.BatchNumber == 0; }).Count;
        }

        //private and static methods and properties

        private static int _nextBatchNumber = 1;

        /// <summary>
        /// Batch number is either 0 for unbatched or an incremental int (1..n)
        /// </summary>
        internal static int NextBatchNumber
        {
            // Post-increment, so the first call returns 1 and numbers never repeat within the
            // process. The counter is static and is shared by all queues.
            get { return _nextBatchNumber++; }
        }

        //lock object to prevent us pulling the queue while the
        //queue is awaiting an update
        private static readonly object batchLock = new object();

        /// <summary>
        /// To aid in the batching of out messages incrementally
        /// </summary>
        private int _batch = -1;

        internal int Batch
        {
            get { return _batch; }
            set { _batch = value; }
        }

        /// <summary>
        /// Takes out only unbatched messages that are still InQueue, leaving batched or
        /// already-sent messages in place.
        /// </summary>
        internal MessageQueue RemoveWaitingMessages()
        {

            lock (batchLock)
            {
                //Find all messages that are in the queue
                MessageQueue ret = new MessageQueue(this.FindAll(delegate(MessageOut test)
                {
                    // This condition must stay the same as the one in RemoveAll below, or messages
                    // will be returned without being removed, or removed without being returned.
                    return test.BatchNumber == 0 && test.SendStatus == MessageSendingStatus.InQueue;
                }));

                //Remove all message that are in the queue
                this.RemoveAll(delegate(MessageOut item)
                {
                    return item.BatchNumber == 0 && item.SendStatus == MessageSendingStatus.InQueue;
                });

                return ret;
            }
        }

        /// <summary>
        /// Set all message with a batch to unbatched (i.e. reassigned batch to 0)
        /// </summary>
        internal void UnbatchAll()
        {

            lock (batchLock)
            {
                // Resets every message to 0, which makes all of them eligible for GetMessageBatch
                // again.
                ForEach(delegate(MessageOut item)
                {
                    item.BatchNumber = 0;
                });
            }

        }

        internal void SetAllStatus(MessageDeliveryStatus status)
        {
            lock (batchLock)
            {
                ForEach(delegate(MessageOut item) { item.DeliveryStatus = status; });
            }
        }

        /// <summary>
        /// Return a List containing all the SMS messages.
        /// </summary>
        internal List<SMS.SMSMessage> SMSMessages()
        {
            List<SMS.SMSMessage> messages = new List<SMS.SMSMessage>();

            foreach (MessageOut qm in this)
            {
                // Matching is by the exact type name, so subclasses of SMSMessage are not
                // included.
                if (qm.GetType().Name == "SMSMessage")
                {
                    messages.Add((SMS.SMSMessage)qm);
                }
            }

            return messages;
        }

        /// <summary>
        /// return a list containing all the voice messgaes
        /// </summary>
        /// <returns></returns>
        internal List<Voice.VoiceMessage> VoiceMessages()
        {
            List<Voice.VoiceMessage> messages = new List<Voice.VoiceMessage>();

            foreach (MessageOut qm in this)
            {
                if (qm.GetType().Name == "VoiceMessage")
                {
                    messages.Add((Voice.VoiceMessage)qm);
                }
            }

            return messages;
        }

        /// <summary>
        /// Return a List containing all the MMS messages.
        /// </summary>
        internal List<MMS.MMSMessage> MMSMessages()
        {
            List<MMS.MMSMessage> messages = new List<MMS.MMSMessage>();

            foreach (MessageOut qm in this)
            {
                if (qm.GetType().Name == "MMSMessage")
                {
                    messages.Add((MMS.MMSMessage)qm);
                }
            }

            return messages;
        }
    }
}
