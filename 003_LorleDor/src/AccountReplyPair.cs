using System;

namespace LorleDor
{
    /// <summary>
    /// Holds account reply information.
    /// </summary>
    internal struct AccountReplyPair
    {
        /// <summary>
        /// This is a struct, so changing LastCheckReply on a copy leaves the original unchanged.
        /// </summary>
        public string AccountName;
        public DateTime LastCheckReply;
    }
}
