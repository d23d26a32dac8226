/*
 * Dials a number on a line the user picks, in digital-data mode, and runs a console terminal over
 * the connected call in the handler given to line.Open. Keystrokes go out one byte at a time
 * through the call's comm handle, while a chain of one-byte asynchronous reads echoes incoming
 * bytes to the console. Main polls the call state until it is Disconnected or Unknown, then closes
 * the line. TAPI is shut down in finally on every exit path.
 */
using System;
using System.IO;
using System.Threading;
using Microsoft.Win32.SafeHandles;
using AddTapi = Traysoft.AddTapi;

namespace DataCall
{
    class Program
    {
        static void Main(string[] args)
        {
			try
			{
				// Initialize AddTapi component.
				AddTapi.TapiApp.Initialize("DataCall");
				AddTapi.TapiApp.TapiError += new AddTapi.TapiErrorEventHandler(OnTapiError);

				// Select a TAPI line.
				string[] lineNames = new string[AddTapi.TapiApp.Lines.Count];
				for (int lineIndex = 0; lineIndex < lineNames.Length; lineIndex++)
				{
					lineNames[lineIndex] = AddTapi.TapiApp.Lines[lineIndex].Name;
				}
				// With no lines, this exception goes to the generic catch below, which prints its
				// message before finally shuts TAPI down.
				if (lineNames.Length == 0) throw new Exception("There are no lines to select.");
				int selectedLineIndex = Select("Please select line:", lineNames);
				AddTapi.TapiLine line = AddTapi.TapiApp.Lines[selectedLineIndex];

				// Get phone number to dial from user.
				Console.Write("Please enter a number to dial: ");
				string phoneNumber = Console.ReadLine().Trim();

				// Open tapi line and place call.
				line.Open(false, DataCallHandler, AddTapi.TapiMediaMode.Digitaldata);
                Console.WriteLine("Dialing {0}", phoneNumber);
                AddTapi.TapiCall call = line.Dial(phoneNumber, false, AddTapi.TapiMediaMode.Digitaldata);
                // The session itself runs in DataCallHandler, so Main only polls the call state
                // once a second here.
                do
                {
                    Thread.Sleep(1000);
                } while (call.State != AddTapi.TapiCallState.Disconnected && call.State != AddTapi.TapiCallState.Unknown);
                line.Close();
				
				Console.WriteLine("\nPress any key to exit.");
				Console.ReadKey(true);
			}
			catch (AddTapi.TapiException tex)
			{
				Console.WriteLine("\n\nTapiException!\n{0}\n", tex.Message);
				Console.ReadKey(false);
			}
			catch (Exception ex)
			{
				Console.WriteLine("\n\nException!\n{0}\n", ex.Message);
				Console.ReadKey(false);
			}
			finally
			{
				AddTapi.TapiApp.Shutdown();
			}
		}

        private static void DataCallHandler(AddTapi.TapiCall tapiCall)
        {
            SafeFileHandle handle = null;

            try
            {
                Console.WriteLine("Data connection has been established.");
                Console.WriteLine("Starting terminal session. Press <Esc> to disconnected the call.\n");

                // Passing true makes the SafeFileHandle own the comm handle, so closing it closes
                // the handle.
                handle = new SafeFileHandle(tapiCall.GetCommHandle(), true);

                // isAsync true opens the stream for asynchronous I/O, which BeginRead in
                // BeginAsyncRead uses.
                using (FileStream fs = new FileStream(handle, FileAccess.ReadWrite, 4096, true))
                {
                    TerminalSession(fs, tapiCall);
                }

                Console.WriteLine("\n\nTerminal session ended.");
            }
            catch (Exception ex)
            {
                Console.WriteLine("\n\nException in DataCallHandler: {0}\n", ex.Message);
            }
            finally
            {
                // Closing the handle here also covers a failure before the using block took the
                // stream, and the call is disconnected whether the session ended normally or
                // threw.
                if (handle != null) handle.Close();
                tapiCall.Disconnect();
            }
        }

        /// <summary>
        /// Runs until Esc is pressed or the call leaves the Connected state, starting the read
        /// chain before any keys are sent.
        /// </summary>
        private static void TerminalSession(FileStream fs, AddTapi.TapiCall tapiCall)
        {
            // Start data read loop.
            BeginAsyncRead(fs);

            // Read all data from user.
            while (tapiCall.State == AddTapi.TapiCallState.Connected)
            {
                // Read data from keyboard.
                if (Console.KeyAvailable)
                {
                    ConsoleKeyInfo cki = Console.ReadKey();

                    // Check exit key pressed.
                    if (cki.Key == ConsoleKey.Escape) break;

                    // Send data to other end.
                    if (cki.KeyChar > '\0' && cki.KeyChar < 256)
                    {
                        fs.WriteByte((byte)cki.KeyChar);
                        fs.Flush();
                    }
                }

                // The short sleep keeps the key-polling loop from spinning the CPU.
                Thread.Sleep(10);
            }
        }

        private static void BeginAsyncRead(FileStream fs)
        {
            try
            {
                AsyncReadState state = new AsyncReadState();
                state.Data = new byte[1];
                state.Stream = fs;

                // A one-byte buffer lets each incoming byte be echoed as soon as it arrives.
                fs.BeginRead(state.Data, 0, 1, AsyncReadCallback, state);
            }
            catch (OperationCanceledException) { }
        }

        private static void AsyncReadCallback(IAsyncResult ar)
        {
            try
            {
                AsyncReadState state = (AsyncReadState)ar.AsyncState;
                int n = state.Stream.EndRead(ar);
                for (int i = 0; i < n; i++) Console.Write((char)state.Data[i]);

                // Each completed read starts the next, and an exception stops the chain after it
                // is printed.
                BeginAsyncRead(state.Stream);
            }
            catch (Exception ex)
            {
                Console.WriteLine("\n\nException in AsyncReadCallback: {0}", ex.Message);
            }
        }

		private static void OnTapiError(object sender, AddTapi.TapiErrorEventArgs e)
		{
			Console.WriteLine("\n\nTapi error: {0}\n", e.Message);
        }

        /// <summary>
        /// Accepts single digit keys only and returns a zero-based index; with three entries,
        /// pressing '2' returns 1, while '5' resets value to 0 and keeps waiting.
        /// </summary>
        private static int Select(string prompt, string[] selection)
        {
            Console.WriteLine(prompt);
            for (int i = 0; i < selection.Length; i++)
            {
                Console.WriteLine("{0} - {1}", i + 1, selection[i]);
            }

            int value = 0;
            do
            {
                char c = Console.ReadKey(true).KeyChar;
                if (Char.IsDigit(c))
                {
                    value = int.Parse(c.ToString());
                    if (value < 1 | value > selection.Length) value = 0;
                }
            } while (value == 0);

            return value - 1;
        }

		/// <summary>
		/// Carries the buffer and stream to AsyncReadCallback through the read's AsyncState.
		/// </summary>
		class AsyncReadState
		{
			public byte[] Data;
			public FileStream Stream;
		}
    }
}
