// Stand-in for the telephony library (see README.md), written from its callers: the phone network
// and the modems are plain TCP on this machine, configured by the file that TELEPHONY_CONFIG names.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Net;
using System.Threading;

namespace Traysoft.AddTapi
{
    public static class TapiApp
    {
        static readonly object sync = new object();
        static List<TapiLine> lines = new List<TapiLine>();
        static List<TapiVoice> voices = new List<TapiVoice>();
        static SynchronizationContext context;
        static Timer timer;
        static string configText;
        static bool initialized;
        internal static DnsEndPoint Exchange;

        static TapiApp() { UseSynchronizationContext = true; }

        /// <summary>When True, events are posted to the context of the thread that called Initialize.</summary>
        public static bool UseSynchronizationContext { get; set; }

        public static event TapiErrorEventHandler TapiError;
        public static event TapiEventHandler LineAdded;
        public static event TapiEventHandler LineClosed;
        public static event TapiEventHandler LineRemoved;
        public static event TapiEventHandler IncomingCall;
        public static event TapiEventHandler CallConnected;
        public static event TapiEventHandler CallDisconnected;

        public static ReadOnlyCollection<TapiLine> Lines
        {
            get { lock (sync) return new List<TapiLine>(lines).AsReadOnly(); }
        }

        public static ReadOnlyCollection<TapiVoice> Voices
        {
            get { lock (sync) return new List<TapiVoice>(voices).AsReadOnly(); }
        }

        public static void Initialize(string appName)
        {
            lock (sync)
            {
                if (initialized) throw new TapiException("TapiApp is already initialized.");
                initialized = true;
                context = UseSynchronizationContext ? SynchronizationContext.Current : null;
            }
            Reload(false);
            timer = new Timer(delegate { Reload(true); }, null, 1000, 1000);
        }

        /// <summary>Closes every line and forgets the lines, voices and event handlers.</summary>
        public static void Shutdown()
        {
            List<TapiLine> open;
            lock (sync)
            {
                if (!initialized) return;
                initialized = false;
                timer.Dispose();
                open = lines;
                lines = new List<TapiLine>();
                voices = new List<TapiVoice>();
                configText = null;
                TapiError = null;
                LineAdded = LineClosed = LineRemoved = IncomingCall = CallConnected = CallDisconnected = null;
            }
            foreach (TapiLine line in open) line.Close();
        }

        /// <summary>Reads the configuration file again and reports what changed in it.</summary>
        static void Reload(bool raise)
        {
            string path = Environment.GetEnvironmentVariable("TELEPHONY_CONFIG");
            string text = "";
            try
            {
                if (!string.IsNullOrEmpty(path) && File.Exists(path)) text = File.ReadAllText(path);
            }
            catch (IOException) { return; }

            var added = new List<TapiLine>();
            var removed = new List<TapiLine>();
            lock (sync)
            {
                if (!initialized || text == configText) return;
                configText = text;
                DnsEndPoint exchange = null;
                var newVoices = new List<TapiVoice>();
                var newLines = new List<TapiLine>();
                foreach (string raw in text.Split('\n'))
                {
                    string entry = raw.Split('#')[0].Trim();
                    if (entry.Length == 0) continue;
                    int eq = entry.IndexOf('=');
                    string key = eq < 0 ? "" : entry.Substring(0, eq).Trim();
                    string value = eq < 0 ? "" : entry.Substring(eq + 1).Trim();
                    string[] parts = value.Split(';');
                    int port, colon = value.LastIndexOf(':');
                    if (key == "exchange" && colon > 0 && int.TryParse(value.Substring(colon + 1), out port))
                        exchange = new DnsEndPoint(value.Substring(0, colon), port);
                    else if (key == "voice" && value.Length > 0)
                        newVoices.Add(new TapiVoice(value));
                    else if (key == "line" && parts.Length <= 3 && parts[0].Trim().Length > 0
                        && int.TryParse(parts.Length > 1 ? parts[1].Trim() : "", out port) && port > 0 && port < 65536
                        && (parts.Length == 2 || parts[2].Trim() == "novoice"))
                    {
                        TapiLine line = lines.Find(l => l.Name == parts[0].Trim());
                        if (line == null) added.Add(line = new TapiLine(parts[0].Trim(), port, parts.Length == 2));
                        newLines.Add(line);
                    }
                    else
                        RaiseError(null, string.Format("Can't read the entry '{0}' in {1}.", entry, path));
                }
                removed = lines.FindAll(l => !newLines.Contains(l));
                Exchange = exchange;
                voices = newVoices;
                lines = newLines;
            }
            if (!raise) return;
            foreach (TapiLine line in removed)
            {
                if (line.IsOpen)
                {
                    line.Close();
                    Raise(() => LineClosed, line, null);
                }
                Raise(() => LineRemoved, line, null);
            }
            foreach (TapiLine line in added) Raise(() => LineAdded, line, null);
        }

        static void Post(Action action)
        {
            SynchronizationContext c = context;
            if (c != null) c.Post(delegate { action(); }, null);
            else action();
        }

        /// <summary>Raises an event; the handlers are read when it is delivered.</summary>
        static void Raise(Func<TapiEventHandler> handlers, TapiLine line, TapiCall call)
        {
            Post(() => { TapiEventHandler h = handlers(); if (h != null) h(null, new TapiEventArgs(line, call)); });
        }

        internal static void RaiseError(TapiLine line, string message)
        {
            Post(() => { TapiErrorEventHandler h = TapiError; if (h != null) h(null, new TapiErrorEventArgs(line, message)); });
        }

        internal static void RaiseIncomingCall(TapiCall call) { Raise(() => IncomingCall, call.Line, call); }
        internal static void RaiseCallConnected(TapiCall call) { Raise(() => CallConnected, call.Line, call); }
        internal static void RaiseCallDisconnected(TapiCall call) { Raise(() => CallDisconnected, call.Line, call); }
    }
}
