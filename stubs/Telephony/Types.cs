// Stand-in for the telephony library (see README.md): its small types, written from their callers.
using System;

namespace Traysoft.AddTapi
{
    public delegate void TapiEventHandler(object sender, TapiEventArgs e);
    public delegate void TapiErrorEventHandler(object sender, TapiErrorEventArgs e);
    public delegate void TapiCallHandler(TapiCall call);

    public enum TapiMediaMode { InteractiveVoice, Digitaldata }

    public enum TapiCallState { Unknown, Idle, Dialing, Offering, Connected, Disconnected }

    public enum TapiDisconnectMode { Normal, Busy, NoAnswer, NoDialtone, Error }

    public class TapiEventArgs : EventArgs
    {
        public TapiEventArgs(TapiLine line, TapiCall call) { Line = line; Call = call; }
        public TapiLine Line { get; private set; }
        public TapiCall Call { get; private set; }
    }

    public class TapiErrorEventArgs : EventArgs
    {
        public TapiErrorEventArgs(TapiLine line, string message) { Line = line; Message = message; }
        public TapiLine Line { get; private set; }
        public string Message { get; private set; }
    }

    public class TapiException : Exception
    {
        public TapiException(string message) : base(message) { }
    }

    /// <summary>Thrown by a call's voice methods once the call has ended.</summary>
    public class TapiDisconnectException : TapiException
    {
        public TapiDisconnectException(string message) : base(message) { }
    }

    public class TapiVoice
    {
        internal TapiVoice(string name) { Name = name; }
        public string Name { get; private set; }
        public override string ToString() { return Name; }
    }
}
