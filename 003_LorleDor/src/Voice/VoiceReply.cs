/*
 * An incoming voice reply whose MessageText is a plain stored string, empty until set. Its
 * constructor is internal.
 */
using System;
using LorleDor.Common;

namespace LorleDor.Voice
{
    [Serializable()]
    public class VoiceReply : MessageIn
    {
        private string _messageText = "";
        internal VoiceReply() : base() { }    
        public override string MessageText
        {
            get
            {
                return _messageText;
            }
            set
            {
                _messageText = value;
            }
        }
    }

}
