/*
 * Serves the Dial page from a temporary copy of its web root in an ASP.NET application domain,
 * with a loopback listener playing the telephone exchange. The constructor starts the listener,
 * copies the site and this assembly in, writes a config naming the listener's port and two lines,
 * and only then creates the host, so the config exists before the page's domain does. Host.Process
 * runs one request and returns the response text. PostBack first GETs the page for its hidden
 * state fields, then POSTs them back with the form values. xUnit builds a new instance, and so a
 * new listener, root and host, for each test.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;
using System.Web.Hosting;
using Xunit;

namespace Web.Tests
{
    /// <summary>The Dial page served by ASP.NET from a copy of its web root, its exchange played here.</summary>
    public class PageTests : IDisposable
    {
        /// <summary>
        /// Port 0 lets the OS choose a free port; the real one is read from LocalEndpoint after
        /// Start.
        /// </summary>
        readonly TcpListener exchange = new TcpListener(IPAddress.Loopback, 0);
        readonly string root = Path.Combine(Path.GetTempPath(), "dial-web-" + Guid.NewGuid().ToString("N"));
        readonly Host host;

        public PageTests()
        {
            exchange.Start();
            string config = Path.Combine(root, "telephony.conf");
            string web = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "Dial");
            Directory.CreateDirectory(Path.Combine(root, "bin"));
            foreach (string file in new[] { "_Default.aspx", "Global.asax", "Web.config" })
                File.Copy(Path.Combine(web, file), Path.Combine(root, file));
            foreach (string file in Directory.GetFiles(Path.Combine(web, "bin")))
                File.Copy(file, Path.Combine(root, "bin", Path.GetFileName(file)));
            // CreateApplicationHost loads Host's assembly in the new domain from the root's bin,
            // so this assembly is copied there.
            File.Copy(typeof(Host).Assembly.Location, Path.Combine(root, "bin", "Web.Tests.dll"));
            // The listener must already be started here: before Start, LocalEndpoint reports port
            // 0.
            File.WriteAllText(config, "exchange=127.0.0.1:" + ((IPEndPoint)exchange.LocalEndpoint).Port + "\nline=Voice Modem;7998\nline=Office Phone;7997;novoice\n");
            // Environment variables are process-wide, so the application domain created next reads
            // this same value.
            Environment.SetEnvironmentVariable("TELEPHONY_CONFIG", config);
            host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", root);
        }

        public void Dispose()
        {
            exchange.Stop();
            Directory.Delete(root, true);
        }

        /// <summary>Posts the page back with the line and number chosen and one button pressed.</summary>
        string PostBack(string button, string number)
        {
            string page = host.Process(null);
            // Takes the value attribute of the element with that id, or an empty string when none
            // matches, and URL-encodes it since view state may hold +, / and =.
            Func<string, string> hidden = name => HttpUtility.UrlEncode(Regex.Match(page, "id=\"" + name + "\" value=\"([^\"]*)\"").Groups[1].Value);
            // The button's name=value pair is what makes ASP.NET raise that button's click; for
            // Dial with 5551234 the body ends in &TextBoxNumber=5551234&ButtonDial=ButtonDial.
            return host.Process("__VIEWSTATE=" + hidden("__VIEWSTATE") + "&__EVENTVALIDATION=" + hidden("__EVENTVALIDATION")
                + "&DropDownListLine=Voice+Modem&TextBoxNumber=" + number + "&" + button + "=" + button);
        }

        [Fact]
        public void ThePageListsTheConfiguredLines()
        {
            string page = host.Process(null);
            Assert.Contains("<option value=\"Voice Modem\">Voice Modem</option>", page);
            Assert.Contains("<option value=\"Office Phone\">Office Phone</option>", page);
        }

        [Fact]
        public void DialReachesTheExchange()
        {
            PostBack("ButtonDial", "5551234");
            // Poll takes microseconds, so this waits up to 20 s for a pending connection on the
            // listening socket.
            Assert.True(exchange.Server.Poll(20000000, SelectMode.SelectRead), "no call reached the exchange");
            using (TcpClient far = exchange.AcceptTcpClient())
            {
                var reader = new StreamReader(far.GetStream());
                Assert.Equal("DIAL 5551234", reader.ReadLine());
            }
        }

        [Fact]
        public void HangupWithoutACallSaysSo()
        {
            Assert.Contains("No active calls on line Voice Modem", PostBack("ButtonHangup", ""));
        }
    }

    /// <summary>Lives in the page's application domain and hands requests to ASP.NET.</summary>
    public class Host : MarshalByRefObject
    {
        /// <summary>Requests _Default.aspx: a GET, or a POST of the form body.</summary>
        public string Process(string body)
        {
            var output = new StringWriter();
            var request = new Request(output, body);
            // ProcessRequest can return before the response is finished, so Done, set in
            // EndOfRequest, is awaited; after 30 s the output so far is returned.
            HttpRuntime.ProcessRequest(request);
            request.Done.WaitOne(30000);
            return output.ToString();
        }
    }

    class Request : SimpleWorkerRequest
    {
        readonly byte[] body;
        public readonly ManualResetEvent Done = new ManualResetEvent(false);

        public Request(TextWriter output, string body) : base("_Default.aspx", null, output)
        {
            this.body = body == null ? null : Encoding.ASCII.GetBytes(body);
        }

        public override string GetHttpVerbName() { return body == null ? "GET" : "POST"; }

        public override string GetKnownRequestHeader(int index)
        {
            // Without the form content type ASP.NET would not parse the POST body into form
            // fields.
            if (body != null && index == HeaderContentType) return "application/x-www-form-urlencoded";
            if (body != null && index == HeaderContentLength) return body.Length.ToString();
            return base.GetKnownRequestHeader(index);
        }

        public override byte[] GetPreloadedEntityBody() { return body; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override void EndOfRequest() { base.EndOfRequest(); Done.Set(); }
    }
}
