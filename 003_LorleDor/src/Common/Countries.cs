using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace LorleDor.Common
{
    /// <summary>
    /// The countries a number can belong to. Patterns follow the country's "+prefix" (see
    /// CountryDetails): mobile, voice (landline or mobile), service number.
    /// </summary>
    public static class Countries
    {
        public static readonly CountryDetails Australia = new CountryDetails("Australia", 61, "4\\d{8}$", "[23478]\\d{8}$", "19\\d{4,6}$");
        public static readonly CountryDetails NewZealand = new CountryDetails("New Zealand", 64, "2\\d{7,9}$", "[234679]\\d{7,9}$");
        public static readonly CountryDetails UnitedKingdom = new CountryDetails("United Kingdom", 44, "7\\d{9}$", "[1237]\\d{8,9}$");
        public static readonly CountryDetails UnitedStates = new CountryDetails("United States", 1, "[2-9]\\d{9}$");
        public static readonly CountryDetails Singapore = new CountryDetails("Singapore", 65, "[89]\\d{7}$", "[689]\\d{7}$");
        public static readonly CountryDetails SouthAfrica = new CountryDetails("South Africa", 27, "[6-8]\\d{8}$", "[1-8]\\d{8}$");

        public static readonly CountryList All = new CountryList { Australia, NewZealand, UnitedKingdom, UnitedStates, Singapore, SouthAfrica };

        /// <summary>
        /// The country whose prefix begins an international number ("+..." or "00..."), the
        /// longest prefix winning; null for a number without one.
        /// </summary>
        public static CountryDetails CountryOfPhoneNumber(string phonenumber)
        {
            if (string.IsNullOrEmpty(phonenumber)) return null;
            string ph = Regex.Replace(phonenumber, @"[^+\d]", "");
            if (ph.StartsWith("00")) ph = "+" + ph.Substring(2);
            if (!ph.StartsWith("+")) return null;
            CountryDetails found = null;
            foreach (CountryDetails c in All)
                if (ph.StartsWith("+" + c.Prefix) && (found == null || c.Prefix.ToString().Length > found.Prefix.ToString().Length))
                    found = c;
            return found;
        }
    }

    /// <summary>
    /// The country list, also looked up by country name.
    /// </summary>
    [Serializable()]
    public class CountryList : List<CountryDetails>
    {
        public CountryDetails this[string country]
        {
            get { return Find(c => c.Country == country); }
        }
    }
}
