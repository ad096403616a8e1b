using System;
using System.Net;
using System.Diagnostics;

namespace LorleDor
{
    /// <summary>
    /// Defines the structure for containing proxy server information
    /// </summary>
    public class ProxyDetails
    {
        public ProxyDetails() { }

        /// <summary>
        /// Creates an exact copy of this instance
        /// </summary>
        /// <returns></returns>
        public ProxyDetails Clone()
        {
            // The cached WebProxy is not copied. The clone builds its own on first GetProxy.
            return new ProxyDetails
                {
                    _domain = _domain,
                    _hostName = _hostName,
                    _password = _password,
                    _Port = _Port,
                    _useDefaultCredentials = _useDefaultCredentials,
                    _username = _username,
                    _useProxy = _useProxy
                };
        }

        #region Member Variables
        private bool _useProxy = false;
        private string _hostName = "";
        /// <summary>
        /// A new instance defaults to port 80 and the logged-on user's credentials.
        /// </summary>
        private int _Port = 80;
        private bool _useDefaultCredentials = true;
        private string _username = "";
        private string _password = "";
        private string _domain = "";
        private WebProxy _proxy = null;
        #endregion
        
        #region Properties
        /// <summary>
        /// Specifies wether to use a proxy server or not
        /// </summary>
        public bool UseProxy
        {
            get { return  _useProxy; }
            set { _useProxy = value; }
        }

        /// <summary>
        /// The hostname of the proxy server to use
        /// </summary>
        public string HostName
        {
            get { return _hostName; }
            set 
            { 
                _hostName = value;
                // Every setter that feeds the WebProxy clears the cache, so the next GetProxy
                // rebuilds it with the new value.
                _proxy = null; //clear the cached proxy so that it will be recreated next time
            }
        }

        /// <summary>
        /// The port number
        /// </summary>
        public int Port
        {
            get { return _Port; }
            set 
            { 
                _Port = value;
                _proxy = null; //clear the cached proxy so that it will be recreated next time                
            }
        }

        /// <summary>
        /// Specifies wether the proxy authentication is using default credentials (i.e. logged on user)
        /// </summary>
        public bool UseDefaultCredentials
        {
            get { return _useDefaultCredentials; }
            set 
            { 
                _useDefaultCredentials = value;
                // Clearing goes through the properties. Their setters also reset the cache, and an
                // empty UserName leaves this flag true.
                if (_useDefaultCredentials)
                {
                    //reset username / password
                    this.UserName = "";
                    this.Password = "";
                }
                _proxy = null; //clear the cached proxy so that it will be recreated next time
            }
        }

        /// <summary>
        /// The authentication username 
        /// </summary>
        public string UserName
        {
            get { return _username; }
            set 
            { 
                _username = value;
                // A non-empty name switches off default credentials. The two settings cannot both
                // be active. Setting an empty name does not switch default credentials back on.
                if (!string.IsNullOrEmpty(_username))
                    _useDefaultCredentials = false;
                _proxy = null; //clear the cached proxy so that it will be recreated next time
            }
        }

        /// <summary>
        /// The authentication password
        /// </summary>
        public string Password
        {
            get { return _password; }
            set 
            { 
                _password = value;
                _proxy = null; //clear the cached proxy so that it will be recreated next time
            }
        }

        /// <summary>
        /// The authentication domain (optional, not most cases not required)
        /// </summary>
        public string Domain
        {
            get { return _domain; }
            set
            {
                _domain = value;
                _proxy = null; //clear the cached proxy so that it will be recreated next time
            }
        }
        #endregion
        #region Public Functions

        /// <summary>
        /// Returns a WebProxy object that can be assigned to WebClient.IWebProxy
        /// based on the properties defined in this class.
        /// </summary>
        /// <returns>Returns a cahced WebProxy object or creates a new one based on the set properties defined in this class. Will return null is no proxy is specified.</returns>
        public WebProxy GetProxy()
        {
            // Returns the cached proxy while one exists. UseProxy is not consulted here; callers
            // decide whether to apply the result.
            if (_proxy == null)
            {
                
                try
                {
                    _proxy = new WebProxy(_hostName, _Port);
                    // Explicit credentials are used only when defaults are off and a user name is
                    // set. Otherwise the logged-on user is used.
                    if (!_useDefaultCredentials && !string.IsNullOrEmpty(this.UserName))
                    {
                        // The domain argument is passed only when one is set.
                        if (string.IsNullOrEmpty(_domain))
                            _proxy.Credentials = new NetworkCredential(_username, _password);
                        else
                            _proxy.Credentials = new NetworkCredential(_username, _password, _domain);
                    }
                    else   
                        _proxy.UseDefaultCredentials = true;
                    
                }
                catch (System.Exception x)
                {
                    // A failure to construct, such as a malformed host name, returns null. Because
                    // the cache stays empty, the next call tries again.
                    Debug.Write(x.ToString());    
                    _proxy = null;
                }

            }
            return _proxy;       
        }

        #endregion
    }
}
