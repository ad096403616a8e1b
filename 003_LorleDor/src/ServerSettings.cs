/*
 * Holds the server-level options for sending messages: message defaults such as validity period
 * and delivery reports, timing and batch limits, proxy details, the logger, the message ID counter
 * and the list of gateway servers. The Servers list is derived state. SetupServers rebuilds it
 * from the gateway address, timeout, secure and test-mode values, and the TimeOut, SecureServer
 * and TestMode setters push their new values into the servers already in the list. Settings
 * persist either to registry values or to an XML file written through ObjectXMLSerializer with
 * ExtraTypesForXML, and each successful load ends by rebuilding the servers. Every load and save
 * catches exceptions, logs them and returns false.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Text;
using LorleDor.Gateway;
using Microsoft.Win32;
using LorleDor.Common;
using System.Xml;
using LorleDor.Resources;
using System.Xml.Serialization;
using System.IO;
using LorleDor.UI.Editors;
using LorleDor.Diagnostics;
using static LorleDor.Messaging;

namespace LorleDor
{
    /// <summary>
    /// Server Level settings for Messages
    /// </summary>
    [Serializable()]
    public class ServerSettings
    {
        private bool _secureServer = false;
        private ValidPeriod _validityPeriod = ValidPeriod.Default;
        private bool _deliveryReport = false;
        private bool _autoSplit = false;
        private bool _autoCheck = true;
        private bool _autoConfirm = true;
        /// <summary>
        /// Seconds; the TimeOut setter keeps this at 10 or more, though the registry load writes
        /// the field directly.
        /// </summary>
        private int _timeOut = 30;
        /// <summary>
        /// The last message ID handed out; NextMessageID increments it before returning it.
        /// </summary>
        private int _lastID = 0;
        private int _batchSize = 100;
        private TimeSpan _autoSendWaitTime = new TimeSpan(0,5,0); // Every 5 Minutes
        /// <summary>
        /// Lower bound applied by the AutoSendWaitTime setter; changing it does not re-check the
        /// current wait time.
        /// </summary>
        private TimeSpan _minWaitTime = new TimeSpan(0,1,0);
        /// <summary>
        /// Rebuilt by SetupServers from the other fields rather than being persisted or cloned.
        /// </summary>
        private Servers _servers = new Servers();
        private ProxyDetails _proxy = new ProxyDetails();
        private bool _testMode = false;
        /// <summary>
        /// Starts as NoLogger, but the constructor always replaces it with a debug-window logger.
        /// </summary>
        private Logger _logger = new NoLogger();
        private string _gatewayAddress = "";
 

 
       /// <summary>
        /// Constructs a new Message Settings object with default values.
        /// </summary>
        public ServerSettings()
        {
            // Builds the server list from the field defaults: a timeout of 30, not secure, not in
            // test mode and no gateway address.
            SetupServers();
            // The field initializer makes this check true on every construction, so each new
            // instance, including clones and deserialized copies, gets a debug-window logger until
            // another logger is assigned.
            if (this.Logger is NoLogger) Logger = Logger.CreateLogger(LogType.DebugWindow, "");
        }

        /// <summary>
        /// Used when the XML form of the wait time is null.
        /// </summary>
        private static TimeSpan _autoSendWaitTimeDefault = new TimeSpan(0,5,0);

         internal TimeSpan MinWaitTime
        {
            get { return _minWaitTime; }
            set { _minWaitTime = value; }
        }

        /// <summary>
        /// Create a copy of this MessageSettings.
        /// </summary>
        /// <returns>Returns newly created Clone of MessageSettings</returns>
        public ServerSettings Clone()
        {
            // The new instance's constructor builds its own logger and servers; both are replaced
            // below.
            ServerSettings _clone = new ServerSettings();
            _clone._validityPeriod = _validityPeriod;
            _clone._deliveryReport = _deliveryReport;
            _clone._autoSplit = _autoSplit;
            _clone._autoCheck = _autoCheck;
            _clone._autoConfirm = _autoConfirm;
            _clone._timeOut = _timeOut;
            _clone._secureServer = _secureServer;
            _clone._lastID = _lastID;
            _clone._batchSize = _batchSize;
            _clone._autoSendWaitTime = _autoSendWaitTime;
            _clone._minWaitTime = _minWaitTime;
            // The proxy goes through ProxyDetails.Clone, but the logger is the same object, shared
            // with this instance.
            _clone._proxy = Proxy.Clone();
            _clone._testMode = _testMode;
            _clone._gatewayAddress = _gatewayAddress;
            _clone._logger = Logger;
            // Servers are rebuilt from the copied address, timeout, secure and test-mode values
            // instead of sharing this instance's list.
            _clone.SetupServers();

            return _clone;            
        }


        [Browsable(false)]
        public Logger Logger
        {
            get 
            {
                // Null is replaced by NoLogger in both the getter and the setter, so callers can
                // write log lines without a null check.
                if (_logger == null)
                {
                    _logger = new NoLogger();
                }
                return _logger; 
            }
            set 
            { 
                if (value == null)
                {
                    _logger = new NoLogger();
                }
                else
                {
                    _logger = value;
                }
            }
        }


        [DefaultValue(ValidPeriod.Default),
        Description("The Validity Period for a message within the mobile network"),
        Category("Default Message Settings")]
        public ValidPeriod ValidityPeriod
        {
            get { return _validityPeriod; }
            set { _validityPeriod = value; Logger.WriteLine(LogEntryType.Extra, "ValidityPeriod changed to : {0} ", _validityPeriod); 
             }
        }

        [DefaultValue(false),
        Description("Request a delivery report for this message (may incur additional charges)"),
        Category("Default Message Settings")]
        public bool DeliveryReport
        {
            get { return _deliveryReport; }
            set { _deliveryReport = value; Logger.WriteLine(LogEntryType.Extra, "DeliveryReport changed to : {0} ", _deliveryReport);}
        }

        [Description("The last MessageID that was assigned to a message.  Will be incremented for the next message."),
        DefaultValue(0),
        Category("Default Message Settings")]
        public int LastMessageID
        {
            get { return _lastID;}
            // Values of 1 or less become 1 (for example, 0 gives 1), so this setter cannot put the
            // counter back to 0.
            set {_lastID = (value <= 1) ? 1: value; Logger.WriteLine(LogEntryType.Extra, "LastMessageID changed to : {0} ", _lastID); }
        }

        internal int LastID
        {
            // Only raises the counter: with _lastID at 50, assigning 40 keeps 50 and assigning 60
            // gives 60.
            set { _lastID = (value <= _lastID) ? _lastID : value ;}
        }


        [DefaultValue(false),
        Description("Automatically split long messages"),
        Category("Default Server Settings")]
        public bool AutoSplit
        {
            get { return _autoSplit; }
            set { _autoSplit = value; Logger.WriteLine(LogEntryType.Extra, "Autosplit changed to : {0} ", _autoSplit);}
        }

        [XmlIgnore(),
        Description("How long to wait between Auto Send/Receives"),
        Category("Default Server Settings")]
        public TimeSpan AutoSendWaitTime
        {
            get { return _autoSendWaitTime; }
            set { 
                _autoSendWaitTime = value; 
                // Clamps to the minimum wait time: with the default one-minute minimum, 30 seconds
                // becomes one minute. Unlike the other setters, this one writes no log line.
                if(_autoSendWaitTime < _minWaitTime)
                        _autoSendWaitTime = _minWaitTime;
                }
        }

        /// <summary>
        /// Because AutoSendWaitTime is marked XmlIgnore, the wait time travels through this string
        /// instead. It is written by TimeSpan.ToString, for example "00:05:00", and read back by
        /// TimeSpan.Parse.
        /// </summary>
        [XmlElement("AutoSendWaitTime", DataType = "duration")]
        public string AutoSendWaitTimeXml
        {
            get { return AutoSendWaitTime.ToString(); }
            set
            {
                if (value == null)
                {
                    AutoSendWaitTime = _autoSendWaitTimeDefault; 
                }
                else
                {
                    // TimeSpan.Parse throws FormatException on unreadable text. An equal value is
                    // left as it is; any other value goes through the clamping setter.
                    TimeSpan time = TimeSpan.Parse(value);
                    if (AutoSendWaitTime == time) return;
                    AutoSendWaitTime = time;
                }
            }
        }

        [DefaultValue(true),
        Description("Automatically check for replies"),
        Category("Default Server Settings")]
        public bool AutoCheck
        {
            get { return _autoCheck; }
            set { _autoCheck = value; Logger.WriteLine(LogEntryType.Extra, "AutoCheck changed to : {0} ", _autoCheck);}
        }

        [DefaultValue(true),
        Description("Automatically confirm receipt of replies and reports"),
        Category("Default Server Settings")]
        public bool AutoConfirm
        {
            get { return _autoConfirm; }
            set { _autoConfirm = value; Logger.WriteLine(LogEntryType.Extra, "AutoConfirm changed to : {0} ", _autoConfirm); }
        }
       /// <summary>
       /// Time out to connect to server.  Value is in seconds.
       /// </summary>
        [Description("Timeout settings for internet connection (Seconds)"),
        DefaultValue(30),
        Category("Default Server Settings")]
        public int TimeOut
        {
            get { return _timeOut; }
            // Values of 10 or less become 10 (for example, 5 gives 10), and the result is pushed
            // to every server currently in the list.
            set { _timeOut = (value <= 10) ? 10 : value ; foreach(Server server in _servers) {server.TimeOut = _timeOut; } 
            Logger.WriteLine(LogEntryType.Extra, "TimeOut changed to : {0} ", _timeOut);}
        }

        [DefaultValue(100),
        Category("Default Server Settings"),
        Description("Number of Messages to send in a batch. Recommended values are in the range of 50 - 500")]
        public int BatchSize
        {
            get { return _batchSize; }
            // Values of 1 or less become 1.
            set { _batchSize = (value <= 1) ? 1 : value; Logger.WriteLine(LogEntryType.Extra, "BatchSize changed to : {0} ", _batchSize); }
        }

        [DefaultValue(false),
        Description("Use https:// protocol to communicate with the lorledor Server"),
        Category("Default Server Settings")]
        public bool SecureServer
        {
            get { return _secureServer; }
            // Pushes the flag to each existing server; servers added later pick it up from the
            // field in SetupServers.
            set { _secureServer = value; foreach (Server server in _servers) { server.SecureServer = _secureServer; }
            Logger.WriteLine(LogEntryType.Extra, "SecureServer changed to : {0} ", _secureServer); }
        }

        [Description("Details of the Proxy Server if required to access the internet")]
        [Category("Default Server Settings")]
        [TypeConverter(typeof(ExpandableObjectConverter))]
        public ProxyDetails Proxy
        {
            set 
            { 
                _proxy = value;
                // A null proxy is replaced by a new ProxyDetails, so code such as the registry
                // load can use Proxy.UseProxy directly.
                if (_proxy == null) _proxy = new ProxyDetails();
            }
            
            get { return _proxy; }
        }
        [DefaultValue(false)]
        [Description("Do not post to the server, just log the post string to the default Logger")]
        [Category("Default Server Settings")]
        public bool TestMode
        {
            get { return _testMode; }
            set
            {
                _testMode = value;
                foreach (Server server in _servers) { server.TestMode = _testMode; }
                Logger.WriteLine(LogEntryType.Extra, "Test Mode changed to : {0} ", _testMode); 
            }
        }

        /// <summary>
        /// host:port of one gateway to use in place of the fixed hosts, e.g. "127.0.0.1:5080" for
        /// the stand-in gateway; empty uses the fixed hosts.
        /// </summary>
        [DefaultValue("")]
        [Description("Address (host:port) of a gateway to use in place of the lorledor servers; leave empty for the lorledor servers")]
        [Category("Default Server Settings")]
        public string GatewayAddress
        {
            get { return _gatewayAddress; }
            // Null becomes empty, and the server list is rebuilt at once, replacing any servers
            // set up earlier, including the test server.
            set { _gatewayAddress = value ?? ""; SetupServers(); }
        }

        internal Servers Servers
        {
            get { return _servers;}
            // Assigning replaces the list object; SetupServers later clears and refills whichever
            // list is assigned.
            set {_servers = value; }
        }

        /// <summary>
        /// Increments the LastID parameter and returns it
        /// </summary>
        /// <returns>The new MessageID.</returns>
        internal int NextMessageID()
        {
            // Pre-increment: with _lastID at 41, the method stores and returns 42, so a fresh
            // instance starting at 0 hands out 1 first.
            _lastID++;
            return _lastID;
        }

        internal void SetupServers()
        {
            _servers.Clear();
            // A non-empty gateway address yields a single server and skips the fixed hosts.
            if (_gatewayAddress.Length > 0)
            {
                _servers.Add(new Server(_gatewayAddress, _timeOut, _secureServer, _testMode));
                return;
            }
            // Otherwise three fixed hosts are added, and the second and third pass an extra true
            // argument to the Server constructor. Each server takes the current timeout, secure
            // and test-mode values.
            _servers.Add(new Server("primary.smsgateway.example", _timeOut, _secureServer, _testMode));
            _servers.Add(new Server("backup1.smsgateway.example", _timeOut, _secureServer, _testMode, true));
            _servers.Add(new Server("backup2.smsgateway.example", _timeOut, _secureServer, _testMode, true));
        }

        internal void SetupTestServer()
        {
            // Replaces the list with one fixed host; the next SetupServers call, from a load or a
            // GatewayAddress change, replaces it again.
            _servers.Clear();
            _servers.Add(new Server("192.168.19.6:81", _timeOut, _secureServer, _testMode));
        }

        /// <summary>
        /// Load Controller Properties from Registry.
        /// </summary>
        public bool LoadSettings(RegistryKey FromRegistryKey)
        {
            try
            {

                #region Load Settings
                string testing = ResourceController.GetString("testing");
                // Booleans go through ToString and bool.Parse because SaveSettings stores them as
                // strings such as "True". The default passed to GetValue is the current field, so
                // an absent value keeps it.
                _deliveryReport = bool.Parse(FromRegistryKey.GetValue("DeliveryReport", _deliveryReport).ToString());
                _validityPeriod = (ValidPeriod)Enum.Parse(typeof(ValidPeriod), (string)FromRegistryKey.GetValue("ValidityPeriod", _validityPeriod.ToString()));
                _autoCheck = bool.Parse(FromRegistryKey.GetValue("AutoCheck", _autoCheck).ToString());
                _autoConfirm = bool.Parse(FromRegistryKey.GetValue("AutoConfirm", _autoConfirm).ToString());
                _autoSplit = bool.Parse(FromRegistryKey.GetValue("AutoSplit", _autoSplit).ToString());
                // TimeOut and BatchSize are saved as integers, so they are cast straight back.
                // Like LastMessageID below, they are assigned to fields and skip the setters'
                // lower limits.
                _timeOut = (int)FromRegistryKey.GetValue("TimeOut", _timeOut);
                _batchSize = (int)FromRegistryKey.GetValue("BatchSize", _batchSize);
                _secureServer = bool.Parse(FromRegistryKey.GetValue("SecureServer", _secureServer).ToString());
                _lastID = int.Parse(FromRegistryKey.GetValue("LastMessageID", _lastID).ToString());
                _testMode = bool.Parse(FromRegistryKey.GetValue("TestMode", _testMode).ToString());

                // Logging Values
                string logSettings = (string)FromRegistryKey.GetValue("LogSettings","");
                // The logger is recreated only when the stored type differs from the current one;
                // LogSettings is used only in that case.
                LogType logType = (LogType)Enum.Parse(typeof(LogType), (string)FromRegistryKey.GetValue("LogType", LogType.None.ToString()));
                if (this.Logger.Type != logType)
                { 
                    _logger = Logger.CreateLogger(logType, logSettings);
                }

                // Stored as total seconds; int.Parse needs a whole number, so 300 gives five
                // minutes. The value is assigned to the field without the minimum-wait clamp.
                _autoSendWaitTime = TimeSpan.FromSeconds(int.Parse(FromRegistryKey.GetValue("AutoSendWaitTime", _autoSendWaitTime.TotalSeconds).ToString()));

                Proxy.UseProxy = bool.Parse(FromRegistryKey.GetValue("UseProxy",Proxy.UseProxy).ToString());
                if (Proxy.UseProxy)
                {
                    string proxyaddress = FromRegistryKey.GetValue("ProxyAddress", "").ToString();
                    // If ProxyPort is missing, GetValue returns the string default, which cannot
                    // be cast to int, so the load stops there and returns false.
                    int port = (int)FromRegistryKey.GetValue("ProxyPort","");
                    Proxy.HostName = proxyaddress;
                    Proxy.Port = port;
                    string proxyusername = FromRegistryKey.GetValue("ProxyUser", "").ToString();
                    // An empty proxy user name switches to default credentials and leaves any
                    // stored password and domain unread.
                    if (string.IsNullOrEmpty(proxyusername))
                    {
                        Proxy.UseDefaultCredentials = true;
                    }
                    else
                    {
                        Proxy.UseDefaultCredentials = false;
                        string proxypassword = FromRegistryKey.GetValue("ProxyPass", "").ToString();
                        string proxydomain = FromRegistryKey.GetValue("ProxyDomain", "").ToString();
                        Proxy.UserName = proxyusername;
                        Proxy.Password = proxypassword;
                        Proxy.Domain = proxydomain;
                    }

                }
                 #endregion
                // Rebuilds the servers so they take the loaded timeout, secure and test-mode
                // values; a failure earlier in the load skips this step and leaves the old servers
                // in place.
                SetupServers();
                return true;
            }
            catch (Exception ex)
            {
                MessageController.Settings.Logger.WriteException(ex);
                return false;
            }

        }

        /// <summary>
        /// Save Controller Properties to Registry
        /// </summary>
        /// <param name="ToRegistryKey"></param>
        public bool SaveSettings(RegistryKey ToRegistryKey)
        {
            try
            {
                #region Save General Settings
                // Value names match LoadSettings; SetValue stores integers as numbers, and stores
                // the booleans and the wait time's TotalSeconds as text.
                ToRegistryKey.SetValue("DeliveryReport", _deliveryReport);
                ToRegistryKey.SetValue("ValidityPeriod", _validityPeriod.ToString());
                ToRegistryKey.SetValue("AutoCheck", _autoCheck);
                ToRegistryKey.SetValue("AutoConfirm", _autoConfirm);
                ToRegistryKey.SetValue("AutoSplit", _autoSplit);
                ToRegistryKey.SetValue("TestMode", _testMode);
                ToRegistryKey.SetValue("LastMessageID", _lastID);
                ToRegistryKey.SetValue("SecureServer", _secureServer);
                ToRegistryKey.SetValue("TimeOut", _timeOut);
                ToRegistryKey.SetValue("BatchSize", _batchSize);

                ToRegistryKey.SetValue("LogSettings", _logger.Settings);
                ToRegistryKey.SetValue("LogType", _logger.Type.ToString());

                ToRegistryKey.SetValue("AutoSendWaitTime",_autoSendWaitTime.TotalSeconds);
                
                // With no proxy, the proxy values are deleted; the false argument stops
                // DeleteValue from throwing when a value is already absent.
                if (Proxy.UseProxy )
                {
                    ToRegistryKey.SetValue("UseProxy", Proxy.UseProxy.ToString());
                    ToRegistryKey.SetValue("ProxyAddress", Proxy.HostName);
                    ToRegistryKey.SetValue("ProxyPort", Proxy.Port);
                  
                    // With default credentials, the stored user, password and domain are removed,
                    // so a later load takes the default-credential branch.
                    if (Proxy.UseDefaultCredentials)
                    {
                        ToRegistryKey.DeleteValue("ProxyUser", false);
                        ToRegistryKey.DeleteValue("ProxyPass", false);
                        ToRegistryKey.DeleteValue("ProxyDomain", false);
                    }
                    else
                    {
                        ToRegistryKey.SetValue("ProxyUser", Proxy.UserName);
                        ToRegistryKey.SetValue("ProxyPass", Proxy.Password);
                        ToRegistryKey.SetValue("ProxyDomain", Proxy.Domain);
                    }
                }
                else
                {
                    ToRegistryKey.DeleteValue("UseProxy", false);
                    ToRegistryKey.DeleteValue("ProxyAddress", false);
                    ToRegistryKey.DeleteValue("ProxyBypassLocal", false);
                    ToRegistryKey.DeleteValue("ProxyBypassList", false);
                    ToRegistryKey.DeleteValue("ProxyUser", false);
                    ToRegistryKey.DeleteValue("ProxyPass", false);
                    ToRegistryKey.DeleteValue("ProxyDomain", false);
                }
  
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
        /// Load Controller Properties from XML file.
        /// </summary>
        public bool LoadSettings(string FileName)
        {
            try
            {
                if (File.Exists(FileName))
                {

                    // Deserializes a separate instance with the same extra types that SaveSettings
                    // uses, then copies values through the setters, so the clamps apply and each
                    // change is logged.
                    ServerSettings _set = ObjectXMLSerializer<ServerSettings>.Load(FileName, ExtraTypesForXML());
                    AutoCheck = _set.AutoCheck;
                    AutoConfirm = _set.AutoConfirm;
                    AutoSplit = _set.AutoSplit;
                    TestMode = _set.TestMode;
                    DeliveryReport = _set.DeliveryReport;                   
                    Proxy = _set.Proxy;
                    // TimeOut, SecureServer and TestMode push their values into the current
                    // servers, which SetupServers below replaces anyway.
                    TimeOut = _set.TimeOut;
                    AutoSendWaitTime = _set.AutoSendWaitTime;
                    BatchSize = _set.BatchSize;
                    LastMessageID = _set.LastMessageID;
                    SecureServer = _set.SecureServer;
                    ValidityPeriod = _set.ValidityPeriod;
                    // Assigning the field skips the setter's SetupServers call, so the list is
                    // rebuilt only once, below.
                    _gatewayAddress = _set.GatewayAddress;

                    // The file's logger type and settings are used only while the current logger
                    // is NoLogger.
                    if (this.Logger is NoLogger) _logger = Logger.CreateLogger(_set.Logger.Type, _set.Logger.Settings);

                    SetupServers();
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
        /// Save Controller Properties to a XML file.
        /// </summary>
        /// <param name="FileName"></param>
        /// <returns></returns>
        public bool SaveSettings(string FileName)
        {
            try
            {
                // An existing file is renamed to FileName.bak after any older backup is deleted,
                // because File.Move does not overwrite; if the save then fails, the backup keeps
                // the previous contents.
                if (File.Exists(FileName))
                {
                    if (System.IO.File.Exists(FileName + ".bak"))
                    {
                        System.IO.File.Delete(FileName + ".bak");
                    }

                    System.IO.File.Move(FileName, FileName + ".bak");
                }

                ObjectXMLSerializer<ServerSettings>.Save(this, FileName, ExtraTypesForXML());
                return true;

            }
            catch (Exception ex)
            {
                MessageController.Settings.Logger.WriteException(ex);
            }
            return false;
        }

        private Type[] ExtraTypesForXML()
        {
            // Lists the types the serializer must know beyond ServerSettings itself, such as the
            // Logger subclasses that the Logger property may hold at run time; Load and Save pass
            // the same list.
            Type[] types = new Type[]
            {
                typeof(ProxyDetails)
                ,typeof(Logger)
                ,typeof(NoLogger)
                ,typeof(WebLogger)
                ,typeof(DebugLogger)
                ,typeof(TextLogger)
                ,typeof(ValidPeriod)
                ,typeof(LogType)
                ,typeof(TimeSpan)
            };

            return types;

        }

    }

}
