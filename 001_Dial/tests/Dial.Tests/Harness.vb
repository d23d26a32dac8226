' Test helpers shared by the VB test projects: a configuration for the stand-in telephony, the far
' end of a call over TCP, and the main form shown as My.MyApplication shows it.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Microsoft.VisualBasic.ApplicationServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Harness

    ''' <summary>Writes the entries to a new configuration file and points TELEPHONY_CONFIG at it.</summary>
    Friend Function WriteConfig(ByVal ParamArray entries() As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "telephony-" & Guid.NewGuid().ToString("N") & ".conf")
        File.WriteAllLines(path, entries)
        Environment.SetEnvironmentVariable("TELEPHONY_CONFIG", path)
        Return path
    End Function

    Friend Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Runs the application's OnCreateMainForm and shows its MainForm, in the part's bin\Debug and
    ''' with the synchronization context that Application.Run gives.
    ''' </summary>
    Friend Function ShowMainForm(ByVal app As WindowsFormsApplicationBase, ByVal part As String) As Form
        Environment.CurrentDirectory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "..", part, "src", "bin", "Debug")
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(WindowsFormsApplicationBase).GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim form As Form = CType(GetType(WindowsFormsApplicationBase).GetProperty("MainForm", flags).GetValue(app, Nothing), Form)
        form.Show()
        Return form
    End Function

    Friend Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Friend Function Items(ByVal list As IEnumerable) As String()
        Return list.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    ''' <summary>Pumps the form's messages until the condition holds; fails after 20 seconds.</summary>
    Friend Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition()
            If DateTime.Now > deadline Then Assert.True(False, "Timed out waiting for " & what)
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Waits until the form's log holds the line.</summary>
    Friend Sub WaitForLog(ByVal form As Form, ByVal line As String)
        WaitFor(Function() Items(Find(Of ListBox)(form, "listBoxLog").Items).Contains(line), "the log line: " & line)
    End Sub
End Module

''' <summary>The far end of a call, played over TCP; every wait pumps the form's messages.</summary>
Friend Class FarEnd
    Implements IDisposable

    Private ReadOnly client As TcpClient
    Private ReadOnly reader As StreamReader

    Private Sub New(ByVal client As TcpClient)
        Me.client = client
        reader = New StreamReader(client.GetStream())
    End Sub

    ''' <summary>Takes the next call that reaches the exchange.</summary>
    Friend Shared Function Accept(ByVal exchange As TcpListener) As FarEnd
        WaitFor(Function() exchange.Pending(), "a call at the exchange")
        Return New FarEnd(exchange.AcceptTcpClient())
    End Function

    ''' <summary>Calls a line's port.</summary>
    Friend Shared Function Calling(ByVal port As Integer, ByVal callerID As String) As FarEnd
        Dim far As New FarEnd(New TcpClient("127.0.0.1", port))
        far.Send("CALL " & callerID & vbLf)
        Return far
    End Function

    Friend Sub Send(ByVal text As String)
        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(text)
        client.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>The next line from the stand-in; Nothing once it has closed the connection.</summary>
    Friend Function ReadLine() As String
        Dim pending As Task(Of String) = reader.ReadLineAsync()
        WaitFor(Function() pending.IsCompleted, "a line from the stand-in")
        Return pending.Result
    End Function

    ''' <summary>Reads lines until one starts with the text, and returns it.</summary>
    Friend Function ReadUntil(ByVal start As String) As String
        Dim line As String
        Do
            line = ReadLine()
            Assert.True(line IsNot Nothing, "The call ended before " & start)
        Loop Until line.StartsWith(start)
        Return line
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        client.Close()
    End Sub
End Class
