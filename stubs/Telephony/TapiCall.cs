// Stand-in for the telephony library (see README.md): a call is one TCP connection to the far end.
// Voice calls send what they play as text lines and take the far end's digits as DTMF; data calls
// carry raw bytes, handed to the caller through a pseudo-terminal.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace Traysoft.AddTapi
{
    public class TapiCall
    {
        readonly object sync = new object();
        readonly Queue<char> digits = new Queue<char>();
        readonly TapiMediaMode mode;
        TcpClient client;
        NetworkStream stream;
        FileStream slave;
        IntPtr commHandle;
        DateTime playEnd = DateTime.MinValue;
        bool keepOnHangup;
        bool ended;

        internal TapiCall(TapiLine line, TapiMediaMode mode, string calledID, string callerID)
        {
            Line = line;
            this.mode = mode;
            CalledID = calledID;
            CallerID = callerID;
            State = calledID != null ? TapiCallState.Dialing : TapiCallState.Offering;
        }

        public TapiLine Line { get; private set; }
        public string CalledID { get; private set; }
        public string CallerID { get; private set; }
        public TapiCallState State { get; private set; }
        public TapiDisconnectMode DisconnectMode { get; private set; }

        /// <summary>Outgoing: asks the exchange for the number and waits for its first line.</summary>
        internal void Dial()
        {
            DnsEndPoint exchange = TapiApp.Exchange;
            var c = new TcpClient();
            try
            {
                if (exchange == null) throw new SocketException();
                c.Connect(exchange.Host, exchange.Port);
            }
            catch (SocketException)
            {
                End(TapiDisconnectMode.NoDialtone);
                return;
            }
            lock (sync)
            {
                if (ended) { c.Close(); return; }
                client = c;
                stream = c.GetStream();
            }
            Send("DIAL " + CalledID);
            if (Line.NoAnswerTimeout > 0) stream.ReadTimeout = Line.NoAnswerTimeout * 1000;
            string answer;
            try { answer = ReadLine(); }
            catch (IOException) { answer = null; }
            catch (ObjectDisposedException) { answer = null; }
            if (answer == "ANSWER")
            {
                stream.ReadTimeout = Timeout.Infinite;
                Connect();
            }
            else End(answer == "BUSY" ? TapiDisconnectMode.Busy : answer == null ? TapiDisconnectMode.NoAnswer : TapiDisconnectMode.Error);
        }

        /// <summary>Incoming: a far end that says CALL is rung and answered.</summary>
        internal void Answer(TcpClient c)
        {
            client = c;
            stream = c.GetStream();
            string first;
            try { first = ReadLine(); }
            catch (IOException) { first = null; }
            if (first == null || !first.StartsWith("CALL "))
            {
                c.Close();
                return;
            }
            CallerID = first.Substring(5).Trim();
            Line.Add(this);
            TapiApp.RaiseIncomingCall(this);
            for (int i = 0; i < Line.RingsToAnswer && !ended; i++)
            {
                Send("RING");
                Thread.Sleep(1000);
            }
            Send("ANSWER");
            Connect();
        }

        /// <summary>Connects the call, starts the line's handler and reads the far end until it hangs up.</summary>
        void Connect()
        {
            if (mode == TapiMediaMode.Digitaldata) OpenTerminal();
            lock (sync)
            {
                if (ended) return;
                State = TapiCallState.Connected;
            }
            TapiApp.RaiseCallConnected(this);
            TapiCallHandler handler = Line.Handler;
            if (handler != null) new Thread(() => handler(this)) { IsBackground = true }.Start();
            try
            {
                byte[] buffer = new byte[4096];
                int n;
                while ((n = stream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    if (mode == TapiMediaMode.Digitaldata)
                    {
                        slave.Write(buffer, 0, n);
                        slave.Flush();
                        continue;
                    }
                    lock (sync)
                    {
                        for (int i = 0; i < n; i++)
                            if ("0123456789*#ABCD".IndexOf((char)buffer[i]) >= 0) digits.Enqueue((char)buffer[i]);
                        Monitor.PulseAll(sync);
                    }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            End(TapiDisconnectMode.Normal);
        }

        /// <summary>Hangs up: the far end gets HANGUP and the connection closes.</summary>
        public void Disconnect()
        {
            lock (sync) if (ended) return;
            Send("HANGUP");
            End(TapiDisconnectMode.Normal);
        }

        void End(TapiDisconnectMode disconnectMode)
        {
            lock (sync)
            {
                if (ended) return;
                ended = true;
                DisconnectMode = disconnectMode;
                State = TapiCallState.Disconnected;
                Monitor.PulseAll(sync);
            }
            if (client != null) client.Close();
            if (slave != null) slave.Dispose();
            TapiApp.RaiseCallDisconnected(this);
        }

        void Send(string text)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text + "\n");
            Write(bytes, bytes.Length);
        }

        void Write(byte[] bytes, int count)
        {
            NetworkStream s = stream;
            try { if (s != null) lock (s) s.Write(bytes, 0, count); }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        /// <summary>Reads one line byte by byte, so nothing after it is taken; Nothing when the far end closed.</summary>
        string ReadLine()
        {
            var line = new List<byte>();
            int b;
            while ((b = stream.ReadByte()) >= 0 && b != '\n') line.Add((byte)b);
            if (b < 0 && line.Count == 0) return null;
            return Encoding.UTF8.GetString(line.ToArray()).TrimEnd('\r');
        }

        TapiDisconnectException Disconnected()
        {
            return new TapiDisconnectException("The call has been disconnected.");
        }

        public void Play(string file)
        {
            Play(file, false);
        }

        /// <summary>Plays a RIFF WAVE file; with keepOnHangup a hang-up lets WaitUntilDone return quietly.</summary>
        public void Play(string file, bool keepOnHangup)
        {
            double seconds = WaveSeconds(file);
            string name = file.Substring(file.LastIndexOfAny(new[] { '/', '\\' }) + 1);
            Queue("PLAY " + name + " " + seconds.ToString("0.###", CultureInfo.InvariantCulture), seconds, keepOnHangup);
        }

        public void Speak(string text)
        {
            Speak(text, false);
        }

        public void Speak(string text, bool keepOnHangup)
        {
            TapiVoice voice = Line.SpeechVoice;
            // The spoken text is never synthesized: its length is estimated at a fixed 0.06
            // seconds per character, which sets how long WaitUntilDone waits, whereas the library
            // speaks the text on the line, so the wait there follows the speech actually produced.
            Queue("SPEAK " + (voice == null ? "default" : voice.Name) + ": " + text, text.Length * 0.06, keepOnHangup);
        }

        void Queue(string command, double seconds, bool keep)
        {
            lock (sync)
            {
                if (ended) throw Disconnected();
                keepOnHangup = keep;
                DateTime now = DateTime.UtcNow;
                playEnd = (playEnd > now ? playEnd : now).AddSeconds(seconds);
            }
            Send(command);
        }

        static double WaveSeconds(string file)
        {
            try
            {
                using (var r = new BinaryReader(File.OpenRead(file)))
                {
                    if (Encoding.ASCII.GetString(r.ReadBytes(4)) == "RIFF" && r.ReadInt32() != 0
                        && Encoding.ASCII.GetString(r.ReadBytes(4)) == "WAVE")
                    {
                        int byteRate = 0;
                        while (true)
                        {
                            string id = Encoding.ASCII.GetString(r.ReadBytes(4));
                            int size = r.ReadInt32();
                            if (id == "data" && byteRate > 0) return (double)size / byteRate;
                            byte[] chunk = r.ReadBytes(size + (size & 1));
                            if (id == "fmt " && chunk.Length >= 12) byteRate = BitConverter.ToInt32(chunk, 8);
                            if (chunk.Length < size) break;
                        }
                    }
                }
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
            throw new TapiException(string.Format("Can't play '{0}': not a readable RIFF WAVE file.", file));
        }

        public void GenerateDigits(string digitsToSend)
        {
            lock (sync) if (ended) throw Disconnected();
            Send("DTMF " + digitsToSend);
        }

        /// <summary>Waits until what was played or spoken has run out, or for seconds.</summary>
        public void WaitUntilDone(int seconds)
        {
            lock (sync)
            {
                DateTime limit = DateTime.UtcNow.AddSeconds(seconds);
                while (true)
                {
                    if (ended)
                    {
                        if (keepOnHangup) return;
                        throw Disconnected();
                    }
                    TimeSpan left = (playEnd < limit ? playEnd : limit) - DateTime.UtcNow;
                    if (left <= TimeSpan.Zero) return;
                    Monitor.Wait(sync, left);
                }
            }
        }

        public string WaitForDigit(int seconds)
        {
            lock (sync)
            {
                char? digit = NextDigit(DateTime.UtcNow.AddSeconds(seconds));
                return digit == null ? null : digit.ToString();
            }
        }

        /// <summary>Digits until max of them, a terminator, the total time or the gap after a digit runs out.</summary>
        public string GatherDigits(int max, string terminators, int seconds, int interDigitSeconds)
        {
            lock (sync)
            {
                var gathered = new StringBuilder();
                DateTime end = DateTime.UtcNow.AddSeconds(seconds);
                while (gathered.Length < max)
                {
                    DateTime gap = DateTime.UtcNow.AddSeconds(interDigitSeconds);
                    char? digit = NextDigit(gathered.Length > 0 && gap < end ? gap : end);
                    if (digit == null || (terminators != null && terminators.IndexOf(digit.Value) >= 0)) break;
                    gathered.Append(digit.Value);
                }
                return gathered.Length == 0 ? null : gathered.ToString();
            }
        }

        /// <summary>The next queued digit, or Nothing at the deadline; called holding sync.</summary>
        char? NextDigit(DateTime deadline)
        {
            while (true)
            {
                if (ended) throw Disconnected();
                if (digits.Count > 0) return digits.Dequeue();
                TimeSpan left = deadline - DateTime.UtcNow;
                if (left <= TimeSpan.Zero) return null;
                Monitor.Wait(sync, left);
            }
        }

        /// <summary>A handle for reading and writing a data call's bytes; the caller closes it.</summary>
        public IntPtr GetCommHandle()
        {
            if (mode != TapiMediaMode.Digitaldata || commHandle == IntPtr.Zero)
                throw new TapiException("The call is not a connected data call.");
            return commHandle;
        }

        [DllImport("libc")] static extern int grantpt(int fd);
        [DllImport("libc")] static extern int unlockpt(int fd);
        [DllImport("libc")] static extern IntPtr ptsname(int fd);
        [DllImport("libc")] static extern int tcgetattr(int fd, byte[] termios);
        [DllImport("libc")] static extern void cfmakeraw(byte[] termios);
        [DllImport("libc")] static extern int tcsetattr(int fd, int when, byte[] termios);

        /// <summary>
        /// Opens a raw pseudo-terminal: the caller gets its master's handle, and the slave's bytes go
        /// to the far end (those of the far end are written to the slave by Connect).
        /// </summary>
        void OpenTerminal()
        {
            var master = new FileStream("/dev/ptmx", FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite);
            int fd = (int)master.SafeFileHandle.DangerousGetHandle();
            grantpt(fd);
            unlockpt(fd);
            slave = new FileStream(Marshal.PtrToStringAnsi(ptsname(fd)), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite);
            int slaveFd = (int)slave.SafeFileHandle.DangerousGetHandle();
            var termios = new byte[256];
            tcgetattr(slaveFd, termios);
            cfmakeraw(termios);
            tcsetattr(slaveFd, 0, termios);
            commHandle = master.SafeFileHandle.DangerousGetHandle();
            master.SafeFileHandle.SetHandleAsInvalid();
            new Thread(() =>
            {
                byte[] buffer = new byte[4096];
                int n;
                try { while ((n = slave.Read(buffer, 0, buffer.Length)) > 0) Write(buffer, n); }
                catch (IOException) { }
                catch (ObjectDisposedException) { }
            }) { IsBackground = true }.Start();
        }
    }
}
