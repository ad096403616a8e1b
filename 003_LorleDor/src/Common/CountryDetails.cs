using System;
using System.Text.RegularExpressions;

namespace LorleDor.Common
{
    [Serializable()]
    public class CountryDetails
    {
        #region Fields
        private string _country;
        private int _prefix;
        /// <summary>
        /// The default pattern is a non-zero digit followed by at least seven digits, used for both
        /// text and voice numbers.
        /// </summary>
        private string _validationCode = "[\\d-[0]](\\d){7,}";
        private string _voiceValidationCode = "[\\d-[0]](\\d){7,}";
        private string _serviceNoValidationCode = "";
        private int _phoneNumberCrapLimit = 6; 
        #endregion

        #region Ctors
        public CountryDetails() { }

        /// <summary>
        /// Constructor that builds country info
        /// </summary>
        /// <param name="country">Name of the country</param>
        /// <param name="prefix">numeric phone number prefix for this country</param>
        /// <param name="validationcode">a RegEx format for the phone number, minus the prefix (i.e. as in "123" rather than "+6123")</param>
        /// <param name="voicevalidationcode">a different phone number regex for voice messaging (i.e. this is a valid landline phone number!) </param>
        /// <param name="servicenovalidationcode">a phone number regex that can be used to locate a mobile phone that provides VAS services. NOTE: A phone number 
        ///that matches this pattern is only flagged; it does not change whether it is valid for the other kinds.</param>
        public CountryDetails(string country, int prefix, string validationcode, string voicevalidationcode, string servicenovalidationcode)
        {
            _country = country;
            _prefix = prefix;
            _validationCode = validationcode;
            _voiceValidationCode = voicevalidationcode;
            _serviceNoValidationCode = servicenovalidationcode;
        }

        public CountryDetails(string country, int prefix, string validationcode, string voicevalidationcode)
        {
            _country = country;
            _prefix = prefix;
            _validationCode = validationcode;
            _voiceValidationCode = voicevalidationcode;
            _serviceNoValidationCode = "";
        }

        /// <summary>
        /// Text and voice numbers share one pattern here, and there is no service-number pattern.
        /// </summary>
        public CountryDetails(string country, int prefix, string validationcode)
        {
            _country = country;
            _prefix = prefix;
            _validationCode = validationcode;
            _voiceValidationCode = validationcode;
            _serviceNoValidationCode = "";
        }

        public CountryDetails(string country, int prefix)
        {
            _country = country;
            _prefix = prefix;
            _validationCode = "[\\d-[0]](\\d){7,}";
            _voiceValidationCode = "[\\d-[0]](\\d){7,}";
            _serviceNoValidationCode = "";
        } 
        #endregion

        /// <summary>
        /// The clone copies the five country fields but not the noise limit, which keeps its
        /// default of six.
        /// </summary>
        public CountryDetails Clone()
        {
            CountryDetails _clone = new CountryDetails();

            _clone._country = _country;
            _clone._prefix = _prefix;
            _clone._validationCode = _validationCode;
            _clone._voiceValidationCode = _voiceValidationCode;
            _clone._serviceNoValidationCode = _serviceNoValidationCode;

            return _clone;
        }

        #region Properties
        public string Country
        {
            get { return _country; }
            set { _country = value; }
        }

        public int Prefix
        {
            get { return _prefix; }
            set { _prefix = value; }
        }

        public string ValidationCode
        {
            get { return _validationCode; }
            set { _validationCode = value; }
        }

        public string VoiceValidationCode
        {
            get { return _voiceValidationCode; }
            set { _voiceValidationCode = value; }
        }

        public string ServiceNoValidationCode
        {
            get { return _serviceNoValidationCode; }
            set { _serviceNoValidationCode = value; }
        } 
        #endregion

        public override string ToString()
        {
            return string.Format("{0} (+{1})", Country, Prefix);
        }

        public string CleanPhoneNumber(string PhoneNumToClean)
        {
            // Null and empty input give an empty string, not null.
            if (string.IsNullOrEmpty(PhoneNumToClean))
                return "";
            // remove all chars other than digits and '+'
            string ph = Regex.Replace(PhoneNumToClean, @"[^+\d]", "");
            // If stripping removed more than six characters beyond the digits and '+', the input
            // is treated as not a phone number and returned unchanged, uncleaned and without a
            // prefix.
            if (PhoneNumToClean.Length > ph.Length + _phoneNumberCrapLimit)
                return PhoneNumToClean;
            if (PhoneNumberIsValid(ph) != PhoneNumberValidity.Invalid)
                return ph;

            // if we get in here, its because we may just need to add the prefix
            if (!PhoneNumberHasCountryCode(ph))
            {
                // replace leading zero with the country code
                if (ph.StartsWith("0"))
                {
                    // A leading trunk zero is dropped, so with prefix 61, "0412345678" becomes
                    // "+61412345678".
                    ph = "+" + Prefix + ph.Substring(1);
                }
                // number already starts with the country code, just add the plus
                else if (ph.StartsWith(Prefix.ToString()))
                {
                    // A number that begins with the prefix digits but has no '+' only gets the
                    // plus, so "61412345678" becomes "+61412345678".
                    ph = string.Format("+{0}", ph);
                }
                // otherwise place country code in front of the actual number
                else if (!ph.StartsWith("+"))
                {
                    // Any other number without a '+' gets "+" and the prefix in front; a '+'
                    // number from another country is left as it is.
                    ph = string.Format("+{0}{1}", Prefix, ph);
                }
            }
            return ph;
        }

        /// <summary>
        /// This checks only the leading "+" and prefix, not the rest of the number.
        /// </summary>
        private bool PhoneNumberHasCountryCode(string PhoneNum)
        {
            return Regex.IsMatch(PhoneNum, @"^\+" + Prefix);
        }

        public PhoneNumberValidity PhoneNumberIsValid(string PhoneNum)
        {
            return PhoneNumberIsValid(PhoneNum, false);
        }

        public PhoneNumberValidity PhoneNumberIsValid(string PhoneNum, bool ServiceNumbersInvalid)
        {
            if (string.IsNullOrEmpty(PhoneNum))
                return PhoneNumberValidity.Invalid;
            // Invalid is the starting value and the flags below are OR-ed in, so one number can be
            // Mobile, Landline and ServiceNo at once.
            PhoneNumberValidity pv = PhoneNumberValidity.Invalid;

            // Each pattern is appended after "^\+" and the prefix with no trailing anchor, so
            // extra characters after a match still pass; with prefix 61 and the default pattern,
            // "+61412345678" matches.
            if (Regex.IsMatch(PhoneNum, @"^\+" + Prefix + _validationCode))
                pv |= PhoneNumberValidity.Mobile;

            if (Regex.IsMatch(PhoneNum, @"^\+" + Prefix + _voiceValidationCode))
                pv |= PhoneNumberValidity.Landline;
            // A service-number match only adds the ServiceNo flag; it never clears Mobile or
            // Landline. Passing true skips the check entirely.
            if (!ServiceNumbersInvalid)
                if (!string.IsNullOrEmpty(_serviceNoValidationCode))
                    if (Regex.IsMatch(PhoneNum, @"^\+" + Prefix + _serviceNoValidationCode))
                        pv |= PhoneNumberValidity.ServiceNo;
            return pv;
        }
    }
}
