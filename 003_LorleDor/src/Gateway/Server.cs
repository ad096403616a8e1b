using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using LorleDor.Diagnostics;
using LorleDor.Exceptions;

namespace LorleDor.Gateway
{
    /// <summary>
    /// One gateway host. Post and Get speak HTTP(S) to it and turn network failures into the
    /// library's exceptions: a timeout is SendTimeOutException, a name that cannot be resolved
    /// NoInternetException, an HTTP error status InvalidResponseException, any other failure
    /// InternetErrorException. In TestMode nothing is sent: the post is logged and an
    /// UnrecognizedErrorException with Posted false is thrown.
    /// </summary>
    internal class Server
    {
        private string _address;
        private int _timeOut;
        private bool _secureServer;
        private bool _testMode;
        private bool _backup;
        private ServerInfo _info = new ServerInfo();

        public Server(string address, int timeOut, bool secureServer, bool testMode)
            : this(address, timeOut, secureServer, testMode, false) { }

        public Server(string address, int timeOut, bool secureServer, bool testMode, bool backup)
        {
            _address = address;
            _timeOut = timeOut;
            _secureServer = secureServer;
            _testMode = testMode;
            _backup = backup;
        }

        public string Address { get { return _address; } }
        public int TimeOut { get { return _timeOut; } set { _timeOut = value; } }
        public bool SecureServer { get { return _secureServer; } set { _secureServer = value; } }
        public bool TestMode { get { return _testMode; } set { _testMode = value; } }
        public bool Backup { get { return _backup; } }
        public ServerInfo Info { get { return _info; } }

        private string Url(string relativeURL)
        {
            return (_secureServer ? "https://" : "http://") + _address + "/" + (relativeURL ?? "").TrimStart('/');
        }

        internal string Post(string body, ActionTypes action, ProxyDetails proxy)
        {
            return Send("POST", Url(""), body, action, proxy);
        }

        internal string Get(string relativeURL, ActionTypes action, ProxyDetails proxy)
        {
            return Send("GET", Url(relativeURL), null, action, proxy);
        }

        private string Send(string method, string url, string body, ActionTypes action, ProxyDetails proxy)
        {
            if (_testMode)
            {
                Messaging.MessageController.Settings.Logger.WriteLine(LogEntryType.Info, "Test mode, not sent to {0}: {1}", url, body);
                throw new UnrecognizedErrorException(false, action, "Test mode: the request was logged and not sent");
            }
            if (proxy == null) proxy = Messaging.MessageController.Settings.Proxy;
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                request.Method = method;
                request.Timeout = _timeOut * 1000;
                request.ReadWriteTimeout = _timeOut * 1000;
                request.Proxy = proxy.UseProxy ? proxy.GetProxy() : null;
                if (body != null)
                {
                    byte[] data = Encoding.UTF8.GetBytes(body);
                    request.ContentType = "text/plain; charset=utf-8";
                    request.ContentLength = data.Length;
                    using (Stream s = request.GetRequestStream()) s.Write(data, 0, data.Length);
                }
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
                    return reader.ReadToEnd();
            }
            catch (WebException ex)
            {
                Messaging.MessageController.Settings.Logger.WriteException(ex);
                switch (ex.Status)
                {
                    case WebExceptionStatus.Timeout: throw new SendTimeOutException();
                    case WebExceptionStatus.NameResolutionFailure:
                    case WebExceptionStatus.ProxyNameResolutionFailure: throw new NoInternetException();
                    case WebExceptionStatus.ProtocolError: throw new InvalidResponseException();
                    default: throw new InternetErrorException();
                }
            }
            catch (IOException ex)
            {
                Messaging.MessageController.Settings.Logger.WriteException(ex);
                throw new InternetErrorException();
            }
        }
    }

    /// <summary>
    /// When a server last timed out; such a server is passed over for five minutes.
    /// </summary>
    internal class ServerInfo
    {
        private DateTime _timedOutAt = DateTime.MinValue;

        public void TimedOut()
        {
            _timedOutAt = DateTime.Now;
        }

        public DateTime TimedOutAt { get { return _timedOutAt; } }

        public bool Available
        {
            get { return DateTime.Now.Subtract(_timedOutAt).TotalMinutes >= 5; }
        }
    }

    /// <summary>
    /// The gateway hosts in order of preference: the first available primary, then the first
    /// available backup; when all have timed out lately, the one that timed out longest ago.
    /// </summary>
    internal class Servers : List<Server>
    {
        public Server GetNextServer()
        {
            if (Count == 0) return null;
            Server next = Find(s => !s.Backup && s.Info.Available) ?? Find(s => s.Info.Available);
            if (next != null) return next;
            next = this[0];
            foreach (Server s in this) if (s.Info.TimedOutAt < next.Info.TimedOutAt) next = s;
            return next;
        }
    }
}
