using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using LorleDor;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LorleDor.Tests
{
    /// <summary>
    /// Starts the stand-in gateway (stubs/SmsGateway) on a free 127.0.0.1 port with a fresh copy
    /// of its accounts, points the library at it, and reads its log.
    /// </summary>
    internal sealed class StandIn : IDisposable
    {
        public readonly int Port = FreePort();
        private readonly Process _process;
        private readonly List<string> _log = new List<string>();

        public StandIn()
        {
            string exe = Find("SmsGateway.exe", "stubs/SmsGateway/bin/Release/net48/SmsGateway.exe");
            // Each process loads the accounts afresh and keeps all changes in memory, so every
            // test starts from the file's credits and passwords.
            string args = Port + " \"" + Find("accounts.txt", "stubs/SmsGateway/accounts.txt") + "\"";
            // On Mono the exe is run through the mono command; elsewhere it is run directly.
            bool mono = Type.GetType("Mono.Runtime") != null;
            _process = new Process
            {
                StartInfo = new ProcessStartInfo(mono ? "mono" : exe, mono ? "\"" + exe + "\" " + args : args)
                { UseShellExecute = false, RedirectStandardOutput = true, CreateNoWindow = true }
            };
            ManualResetEventSlim listening = new ManualResetEventSlim();
            _process.OutputDataReceived += (s, e) =>
            {
                if (e.Data == null) return;
                lock (_log) _log.Add(e.Data);
                // The gateway prints its "listening" line after listener.Start, so seeing it means
                // requests will be accepted.
                if (e.Data.Contains("listening")) listening.Set();
            };
            _process.Start();
            _process.BeginOutputReadLine();
            // No startup line within 20 s, from a crash or a port already taken, throws and fails
            // the test.
            if (!listening.Wait(20000)) throw new InvalidOperationException("the stand-in gateway did not start");
            Messaging.MessageController.Settings.GatewayAddress = "127.0.0.1:" + Port;
        }

        public string[] Log
        {
            // The output handler adds lines on another thread, so a copy is taken under the lock.
            get { lock (_log) return _log.ToArray(); }
        }

        /// <summary>Waits (up to 10 s) for a log line that passes the test.</summary>
        public void WaitForLog(Func<string, bool> test)
        {
            // Polls every 100 ms, at most 100 times, then asserts, so a line that never comes
            // fails the test.
            for (int i = 0; i < 100 && !Log.Any(test); i++) Thread.Sleep(100);
            Assert.Contains(Log, l => test(l));
        }

        public void PutReply(string number, string text)
        {
            using (WebClient client = new WebClient())
                client.UploadString("http://127.0.0.1:" + Port + "/reply", "number=" + Uri.EscapeDataString(number) + "&text=" + Uri.EscapeDataString(text));
        }

        public void Dispose()
        {
            if (!_process.HasExited) _process.Kill();
            _process.Dispose();
        }

        public static int FreePort()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        /// <summary>A file beside the tests, else at its place in the repository.</summary>
        private static string Find(string name, string inRepository)
        {
            // Looks beside the test assembly first. It then tries the repository-relative path
            // from each parent folder upward.
            string here = Path.GetDirectoryName(typeof(StandIn).Assembly.Location);
            if (File.Exists(Path.Combine(here, name))) return Path.Combine(here, name);
            for (DirectoryInfo dir = new DirectoryInfo(here); dir != null; dir = dir.Parent)
            {
                string path = Path.Combine(dir.FullName, inRepository);
                if (File.Exists(path)) return path;
            }
            throw new FileNotFoundException("build stubs/SmsGateway first", inRepository);
        }
    }

    /// <summary>
    /// Records the events Messaging raises; a test clears it, acts, and takes the next event of
    /// a name.
    /// </summary>
    public sealed class Raised
    {
        /// <summary>
        /// Handlers on any thread can add events while a test blocks in Next.
        /// </summary>
        private readonly BlockingCollection<KeyValuePair<string, EventArgs>> _events = new BlockingCollection<KeyValuePair<string, EventArgs>>();

        public Raised()
        {
            Messaging m = Messaging.MessageController;
            m.CreditChecked += (s, e) => _events.Add(new KeyValuePair<string, EventArgs>("CreditChecked", e));
            m.MessagesSent += (s, e) => _events.Add(new KeyValuePair<string, EventArgs>("MessagesSent", e));
            m.MessagesNOTSent += (s, e) => _events.Add(new KeyValuePair<string, EventArgs>("MessagesNOTSent", e));
            m.DetailsUpdated += (s, e) => _events.Add(new KeyValuePair<string, EventArgs>("DetailsUpdated", e));
            m.RepliesConfirmed += (s, e) => _events.Add(new KeyValuePair<string, EventArgs>("RepliesConfirmed", e));
            m.ErrorThrown += (s, e) => _events.Add(new KeyValuePair<string, EventArgs>("ErrorThrown", e));

            // Messaging's first completed command runs one credit check of its UserAccount; it is
            // spent here, with nothing listening, so that no test sees it.
            m.Settings.GatewayAddress = "127.0.0.1:" + StandIn.FreePort();
            m.CheckCredit(new Account());
            Next<Events.ErrorThrownEventArgs>("ErrorThrown");
        }

        public void Clear()
        {
            KeyValuePair<string, EventArgs> item;
            // Drains without blocking and stops when the collection is empty.
            while (_events.TryTake(out item)) { }
        }

        public T Next<T>(string name) where T : EventArgs
        {
            DateTime until = DateTime.Now.AddSeconds(15);
            KeyValuePair<string, EventArgs> item;
            // Each pass recomputes the time left, down to zero, for 15 s in all. Each event of
            // another name is dropped, so tests must ask for events in the order they are raised.
            while (_events.TryTake(out item, until.Subtract(DateTime.Now) > TimeSpan.Zero ? until.Subtract(DateTime.Now) : TimeSpan.Zero))
                if (item.Key == name) return (T)item.Value;
            throw new TimeoutException(name + " was not raised");
        }
    }
}
