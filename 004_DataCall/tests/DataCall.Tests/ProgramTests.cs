/*
 * Runs the DataCall console program under script, which gives it a pseudo-terminal, types keys
 * into its standard input and copies all it prints into a shared buffer from a background thread.
 * Until polls any condition for up to 20 seconds. The first test plays the exchange on a loopback
 * listener: the program picks its one line, dials, gets an answer, passes bytes both ways, and on
 * Esc sends HANGUP and closes the connection. The second gives it an empty config and expects the
 * no-lines message.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

namespace DataCall.Tests
{
    public class ProgramTests
    {
        /// <summary>A far end at the exchange answers the data call.</summary>
        [Fact]
        public void TheTerminalSessionCarriesBytesBothWaysUntilEsc()
        {
            var exchange = new TcpListener(IPAddress.Loopback, 0);
            exchange.Start();
            string config = Path.GetTempFileName();
            File.WriteAllText(config, "exchange=127.0.0.1:" + ((IPEndPoint)exchange.LocalEndpoint).Port + "\nline=Data Modem;7999\n");
            var screen = new StringBuilder();
            using (Process program = Start(config, screen))
            {
                Func<string, bool> shows = text => { lock (screen) return screen.ToString().Contains(text); };
                try
                {
                    Until(() => shows("1 - Data Modem"));
                    Type(program, "1");
                    Until(() => shows("Please enter a number to dial: "));
                    Type(program, "5551234\r");
                    Until(exchange.Pending);
                    using (TcpClient far = exchange.AcceptTcpClient())
                    {
                        NetworkStream stream = far.GetStream();
                        stream.ReadTimeout = 20000;
                        // 13 bytes: DIAL and a space are 5, the number 7 and the newline 1.
                        Assert.Equal("DIAL 5551234\n", Read(stream, 13));
                        // 21 bytes in one write: ANSWER and its newline (7) with 14 bytes of data
                        // right behind, so both arrive together.
                        stream.Write(Encoding.ASCII.GetBytes("ANSWER\nhello from far"), 0, 21);
                        Until(() => shows("Data connection has been established.") && shows("hello from far"));
                        Type(program, "xyz");
                        Assert.Equal("xyz", Read(stream, 3));
                        // Esc (0x1B) ends the terminal session; the far end must then see HANGUP,
                        // 7 bytes with its newline.
                        Type(program, "\u001b");
                        Assert.Equal("HANGUP\n", Read(stream, 7));
                        // A read of 0 bytes means the program closed its side of the connection.
                        Assert.Equal(0, stream.Read(new byte[1], 0, 1));
                    }
                    Until(() => shows("Terminal session ended.") && shows("Press any key to exit."));
                    Type(program, "q");
                    Assert.True(program.WaitForExit(20000));
                }
                catch (Exception) { Console.WriteLine(screen); throw; }
                finally
                {
                    if (!program.HasExited) program.Kill();
                    exchange.Stop();
                    File.Delete(config);
                }
            }
        }

        [Fact]
        public void WithNoLinesItSaysSoInsteadOfWaitingForAPick()
        {
            // GetTempFileName creates an empty file, so the config names no exchange and no lines.
            string config = Path.GetTempFileName();
            var screen = new StringBuilder();
            using (Process program = Start(config, screen))
            {
                try
                {
                    Until(() => { lock (screen) return screen.ToString().Contains("There are no lines to select."); });
                    Type(program, "q");
                    Assert.True(program.WaitForExit(20000));
                }
                finally
                {
                    if (!program.HasExited) program.Kill();
                    File.Delete(config);
                }
            }
        }

        /// <summary>
        /// Starts DataCall.exe from its bin\Debug in a terminal (script's pseudo-terminal, which takes
        /// the keys from our writes), as the README starts it, and copies what it shows to screen.
        /// </summary>
        static Process Start(string config, StringBuilder screen)
        {
            // script -q -f -e -c runs the command quietly, flushing as it goes; its transcript
            // goes to /dev/null, so only the redirected output keeps the screen.
            var start = new ProcessStartInfo("script", "-qfec \"mono DataCall.exe\" /dev/null")
            {
                WorkingDirectory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "bin", "Debug"),
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
            };
            start.EnvironmentVariables["TELEPHONY_CONFIG"] = config;
            start.EnvironmentVariables["TERM"] = "xterm";
            Process program = Process.Start(start);
            // Reads char by char, not by line, so prompts that end without a newline reach screen
            // at once; the loop ends when the output closes.
            new Thread(() => { int c; while ((c = program.StandardOutput.Read()) >= 0) lock (screen) screen.Append((char)c); }) { IsBackground = true }.Start();
            return program;
        }

        static void Type(Process program, string keys)
        {
            foreach (char key in keys)
            {
                program.StandardInput.Write(key);
                program.StandardInput.Flush();
                // Each key is flushed alone with a 100 ms pause, so 5551234\r takes about 0.8 s.
                Thread.Sleep(100);
            }
        }

        static string Read(NetworkStream stream, int count)
        {
            var bytes = new byte[count];
            int got = 0, n;
            while (got < count && (n = stream.Read(bytes, got, count - got)) > 0) got += n;
            return Encoding.ASCII.GetString(bytes, 0, got);
        }

        static void Until(Func<bool> condition)
        {
            DateTime deadline = DateTime.Now.AddSeconds(20);
            while (!condition())
            {
                Assert.True(DateTime.Now < deadline, "timed out");
                Thread.Sleep(50);
            }
        }
    }
}
