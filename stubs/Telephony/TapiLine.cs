// Stand-in for the telephony library (see README.md): a line of the configuration file. Its
// incoming calls come in on a loopback port, its outgoing calls go to the configured exchange.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Traysoft.AddTapi
{
    public class TapiLine
    {
        readonly object sync = new object();
        readonly List<TapiCall> calls = new List<TapiCall>();
        readonly int port;
        TcpListener listener;

        internal TapiLine(string name, int port, bool supportsVoice)
        {
            Name = name;
            this.port = port;
            SupportsVoice = supportsVoice;
        }

        public string Name { get; private set; }
        public bool SupportsVoice { get; private set; }
        public bool IsOpen { get; private set; }
        public TapiVoice SpeechVoice { get; set; }
        /// <summary>Seconds an outgoing call waits for the answer; 0 waits for ever.</summary>
        public int NoAnswerTimeout { get; set; }
        public int RingsToAnswer { get; set; }
        internal TapiCallHandler Handler { get; private set; }
        internal TapiMediaMode MediaMode { get; private set; }

        /// <summary>Every call of the line, ended ones included.</summary>
        public ReadOnlyCollection<TapiCall> Calls
        {
            get { lock (sync) return new List<TapiCall>(calls).AsReadOnly(); }
        }

        public override string ToString() { return Name; }

        public void Open(bool incoming, TapiCallHandler handler)
        {
            Open(incoming, handler, TapiMediaMode.InteractiveVoice);
        }

        /// <summary>Opens the line; with incoming True it answers the calls that reach its port.</summary>
        public void Open(bool incoming, TapiCallHandler handler, TapiMediaMode mode)
        {
            lock (sync)
            {
                if (IsOpen) throw new TapiException(string.Format("Line '{0}' is already open.", Name));
                if (incoming)
                {
                    var l = new TcpListener(IPAddress.Loopback, port);
                    try { l.Start(); }
                    catch (SocketException ex)
                    {
                        TapiApp.RaiseError(this, string.Format("Can't listen on port {0}: {1}", port, ex.Message));
                        return;
                    }
                    listener = l;
                    new Thread(() => Accept(l)) { IsBackground = true }.Start();
                }
                Handler = handler;
                MediaMode = mode;
                IsOpen = true;
            }
        }

        /// <summary>Ends the line's active calls and stops listening.</summary>
        public void Close()
        {
            TcpListener l;
            lock (sync)
            {
                if (!IsOpen) return;
                IsOpen = false;
                l = listener;
                listener = null;
            }
            if (l != null) l.Stop();
            foreach (TapiCall call in Calls) call.Disconnect();
        }

        public TapiCall Dial(string number, bool synchronous)
        {
            return Dial(number, synchronous, MediaMode);
        }

        /// <summary>Places a call through the exchange; the parts pass False and get the call at once.</summary>
        public TapiCall Dial(string number, bool synchronous, TapiMediaMode mode)
        {
            if (!IsOpen) throw new TapiException(string.Format("Line '{0}' is not open.", Name));
            var call = new TapiCall(this, mode, number, null);
            Add(call);
            new Thread(call.Dial) { IsBackground = true }.Start();
            return call;
        }

        internal void Add(TapiCall call)
        {
            lock (sync) calls.Add(call);
        }

        void Accept(TcpListener l)
        {
            while (true)
            {
                TcpClient client;
                try { client = l.AcceptTcpClient(); }
                catch (Exception) { return; }
                var call = new TapiCall(this, MediaMode, null, null);
                new Thread(() => call.Answer(client)) { IsBackground = true }.Start();
            }
        }
    }
}
