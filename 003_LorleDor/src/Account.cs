/*
 * Holds the login credentials and contact details of one gateway account and stores them in two
 * ways: as registry values, which LoadSettings and SaveSettings read and write by value name, and
 * as an XML file written through ObjectXMLSerializer. The properties carry property-grid and
 * XmlAttribute metadata, so the same members drive both the editor and the file format. Country
 * and Balance are marked XmlIgnore, so the XML path carries only the seven string fields, while
 * the registry path also stores the country code. Every load and save catches its own exceptions,
 * logs them through MessageController.Settings.Logger and reports success as a bool.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using LorleDor.Gateway;
using static LorleDor.Messaging;
using System.Xml.Serialization;
using Microsoft.Win32;
using System.IO;

namespace LorleDor
{
    /// <summary>
    /// Details from Registry
    /// </summary>
    public class Account
    {
        /// <summary>
        /// Leaves every field at its initializer: empty strings, the Australia country and a
        /// balance of -1.
        /// </summary>
        public Account()
        {
        }
        /// <summary>
        /// Sets only the login pair; the contact fields, country and balance keep their defaults.
        /// </summary>
        public Account(string UserName, string Password)
        {
            _user = UserName;
            _password = Password;
        }
        private string _user = "";
        private string _password = "";
        private string _contactEmail = "";
        private string _contactPhone ="";
        private string _contactLandLine = "";
        private string _contactFirstName = "";
        private string _contactLastName = "";
        /// <summary>
        /// Default country; the Country getter also falls back to this value when the field has
        /// become null.
        /// </summary>
        private LorleDor.Common.CountryDetails _country = Common.Countries.Australia;
        /// <summary>
        /// -1 marks an unknown balance; no load or save method here stores it, so it lives only in
        /// memory.
        /// </summary>
        private int _balance = -1;

        /// <summary>
        /// Create a copy of this Account
        /// </summary>
        /// <returns></returns>
        public Account Clone()
        {
            // Builds the copy field by field; the country goes through CountryDetails.Clone rather
            // than a plain assignment, while the strings and the balance are assigned directly.
            Account _clone = new Account();
            _clone._user = _user;
            _clone._password = _password;
            _clone._contactFirstName = _contactFirstName;
            _clone._contactLastName = _contactLastName;
            _clone._contactPhone = _contactPhone;
            _clone._contactLandLine = _contactLandLine;
            _clone._contactEmail = _contactEmail;
            _clone._country = _country.Clone();
            _clone._balance = _balance;
            return _clone;
        }

        [Category(" Login Details"),
        ParenthesizePropertyName(true),
        DisplayName("User Name"),
        Description("The lorledor account username"),
        XmlAttribute()]
        public string User
        {
            set { _user = value; }
            get { return _user; }
        }

        [Category(" Login Details"),
        Description("The lorledor account password"),
        PasswordPropertyText(true),
        XmlAttribute()]
        public string Password
        {
            set { _password = value; }
            get { return _password; }
        }

        [Category("Contact Details"),
        Description("Account contact's email address"),
        DisplayName("Contact Email"),
        XmlAttribute()]
        public string ContactEmail
        {
            get { return _contactEmail; }
            set { _contactEmail = value; }
        }

        [Category("Contact Details"),
        Description("Account contact's mobile phone number."),
        DisplayName("Contact Mobile Phone"),
        XmlAttribute()]
        public string ContactPhone
        {
            get { return _contactPhone; }
            set { _contactPhone = value ; }
         }

        [Category("Contact Details"),
        Description("Account contact's landline phone number"),
        DisplayName("Contact Landline Phone"),
        XmlAttribute()]
        public string ContactLandLine
        {
            get { return _contactLandLine; }
            set { _contactLandLine = value; }
        }

        [Category("Contact Details"),
        ParenthesizePropertyName(true),
        Description("Account contact's First name"),
        DisplayName("Contact First Name"),
        XmlAttribute()]
        public string ContactFirstName
        {
            get { return _contactFirstName; }
            set { _contactFirstName = value; }
        }

        [Category("Contact Details"),
        ParenthesizePropertyName(true),
        Description("Account contact's Last name"),
        DisplayName("Contact Last Name"),
        XmlAttribute()]
        public string ContactLastName
        {
            get { return _contactLastName; }
            set { _contactLastName = value; }
        }

        /// <summary>
        /// XmlIgnore keeps the country out of the XML file, so only the registry methods persist
        /// it; the type converter lets the property grid edit it.
        /// </summary>
        [TypeConverter(typeof(LorleDor.UI.Editors.CountryConverter))]
        [XmlIgnore()]
        public LorleDor.Common.CountryDetails Country
        {
            get 
            {
                // Repairs a null country on read, so callers such as SaveSettings can use
                // Country.Country without a null check.
                if (_country == null) _country = Common.Countries.Australia;
                return _country;
            }
            set { _country = value; }
       }

        [Category("Account Details"),
        Description("The number of messages that can be sent before credit expires. A value of -1 means the balance is unknown."),
        DisplayName("Credit Balance"),
        XmlIgnore()]
        public int Balance
        {
            get { return _balance; }
            set { _balance = value; }
        }

        /// <summary>
        /// Load settings from Registry Key - Used to migrate from previous versions 
        /// </summary>
        /// <param name="FromRegistryKey"></param>
        public bool LoadSettings(RegistryKey FromRegistryKey)
        {
            try
            {

                #region Gateway Account Details
                // Each GetValue falls back to the current field, so a value missing from the key
                // leaves that field unchanged.
                _user = (string)FromRegistryKey.GetValue("User", _user);
                _password = (string)FromRegistryKey.GetValue("Password", _password);

                // ContactName holds a whole name in one value; it is only read here and is never
                // written by SaveSettings.
                string name = (string)FromRegistryKey.GetValue("ContactName", "");
                string fname = (string)FromRegistryKey.GetValue("ContactFirstName", _contactFirstName);
                string lname = (string)FromRegistryKey.GetValue("ContactLastName", _contactLastName);

                // The combined name is split only when neither a first nor a last name was found
                // and ContactName is not empty. For example, "X Y Z" gives the first name "X" and
                // the last name " Y Z", because Substring keeps the leading space and everything
                // after the first word.
                if (string.IsNullOrEmpty(fname) && string.IsNullOrEmpty(lname) && string.IsNullOrEmpty(name) == false)
                {
                    string[] part = name.Split(' ');
                    fname = part[0];
                    lname = name.Substring(part[0].Length);
                }

                _contactLastName = lname;
                _contactFirstName = fname;
                _contactPhone = (string)FromRegistryKey.GetValue("ContactPhone", _contactPhone);
                _contactLandLine = (string)FromRegistryKey.GetValue("ContactLandLine", _contactLandLine);
                _contactEmail = (string)FromRegistryKey.GetValue("ContactEmail", _contactEmail);
                // The country is stored as its code; when the value is absent, the current
                // country's code is used, and the code is then looked up in Countries.All.
                string _ctrycode = (string)FromRegistryKey.GetValue("Country", Country.Country);
                _country = LorleDor.Common.Countries.All[_ctrycode];
                #endregion

                return true;

            }
            catch (Exception ex)
            {
                // On any failure the method logs and returns false, but fields assigned before the
                // failing step keep their new values.
                MessageController.Settings.Logger.WriteException(ex);
                return false;
            }

        }

        /// <summary>
        /// Save Account details Registry Key - Used to migrate from previous versions 
        /// </summary>
        /// <param name="ToRegistryKey"></param>
        public bool SaveSettings(RegistryKey ToRegistryKey)
        {
            try
            {
                #region Save User Details
                // Writes the same value names that LoadSettings reads, except ContactName, which
                // is never written.
                ToRegistryKey.SetValue("User", _user);
                ToRegistryKey.SetValue("Password", _password);
                ToRegistryKey.SetValue("ContactFirstName", _contactFirstName);
                ToRegistryKey.SetValue("ContactLastName", _contactLastName);
                ToRegistryKey.SetValue("ContactPhone", _contactPhone);
                ToRegistryKey.SetValue("ContactLandLine", _contactLandLine);
                ToRegistryKey.SetValue("ContactEmail", _contactEmail);
                // Reads through the Country property, so a null country is stored as the code of
                // the Australia default.
                ToRegistryKey.SetValue("Country", this.Country.Country);
                #endregion

                return true;
            }
            catch (Exception ex)
            {
                MessageController.Settings.Logger.WriteException(ex);
                return false;
            }
        }

        /// <summary>
        /// Load Account details XML file
        /// </summary>
        /// <param name="FileName"></param>
        public bool LoadSettings(string FileName)
        {
            try
            {
                // A missing file is not an error: nothing changes and the method returns false.
                if (File.Exists(FileName))
                {
                    // Deserializes a separate Account and copies its values into this instance
                    // through the property setters, so references to this object held elsewhere
                    // see the new values.
                    Account _set = ObjectXMLSerializer<Account>.Load(FileName);
                    // Only the seven string properties are copied; Country and Balance keep their
                    // current values because the file does not carry them.
                    User = _set.User;
                    Password = _set.Password;
                    ContactFirstName = _set.ContactFirstName;
                    ContactLastName = _set.ContactLastName;
                    ContactPhone = _set.ContactPhone;
                    ContactLandLine = _set.ContactLandLine;
                    ContactEmail = _set.ContactEmail;   

                    return true;
                }
            }
            catch (Exception ex)
            {
                MessageController.Settings.Logger.WriteException(ex);
            }
            return false;
        }

        /// <summary>
        /// Save Account Details to a XML file.
        /// </summary>
        /// <param name="FileName"></param>
        /// <returns></returns>
        public bool SaveSettings(string FileName)
        {
            try
            {
                // An existing file is first renamed to FileName.bak. Any older backup is deleted
                // first, because File.Move does not overwrite an existing target.
                if (File.Exists(FileName))
                {
                    if (System.IO.File.Exists(FileName + ".bak"))
                    {
                        System.IO.File.Delete(FileName + ".bak");
                    }

                    System.IO.File.Move(FileName, FileName + ".bak");
                }

                // If serialization fails after the rename, the previous contents remain in the
                // .bak file, and the method logs the error and returns false.
                ObjectXMLSerializer<Account>.Save(this, FileName);
                return true;
            }
            catch (Exception ex)
            {
                MessageController.Settings.Logger.WriteException(ex);
            }
            return false;

        }
    }
}
