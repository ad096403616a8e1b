using System;

namespace LorleDor.Common
{
    /// <summary>
    /// Enumeration Referring to the different number types
    /// a phone number can contain.
    /// </summary>
    [Flags]
    public enum PhoneNumberValidity
    {
        /// <summary>
        /// Numbeer is invalid
        /// </summary>
        Invalid = 0,

        /// <summary>
        /// Mobile number
        /// </summary>
        Mobile = 1,
        /// <summary>
        /// Landline number
        /// </summary>
        Landline = 2,
        /// <summary>
        /// Either a Mobile or Landline number
        /// </summary>
        Either = 3,

        /// <summary>
        /// Short code
        /// </summary>
        ServiceNo = 4
    }
}
