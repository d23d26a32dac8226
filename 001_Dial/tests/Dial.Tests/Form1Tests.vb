Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly exchange As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly config As String
    Private ReadOnly form As Form

    Public Sub New()
        exchange.Start()
        config = WriteConfig("exchange=127.0.0.1:" & CType(exchange.LocalEndpoint, IPEndPoint).Port,
                             "line=Voice Modem;" & FreePort(), "line=Office Phone;" & FreePort() & ";novoice")
        form = ShowMainForm(New Global.My.MyApplication(), "001_Dial")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a new instance for each Fact and disposes it afterwards, so every test gets
        ' its own form, its own exchange listener and its own configuration file.
        form.Close()
        exchange.Stop()
    End Sub

    <Fact>
    Public Sub StartListsTheConfiguredLines()
        ' The expected order is the order of the line entries in the file. The exchange entry is
        ' not a line, so it does not appear.
        Assert.Equal({"Voice Modem", "Office Phone"}, Items(Find(Of ComboBox)(form, "comboBoxLine").Items))
    End Sub

    Private Sub ClickDial()
        ' Index 1 is "Office Phone", the second line entry, which the log assertions in Dial name.
        Find(Of ComboBox)(form, "comboBoxLine").SelectedIndex = 1
        Find(Of TextBox)(form, "textBoxNumber").Text = "5551234"
        Find(Of Button)(form, "buttonDial").PerformClick()
    End Sub

    ''' <summary>
    ''' Leaves the call dialled on Office Phone and returns the accepted connection. The caller then
    ''' decides how the far end responds.
    ''' </summary>
    Private Function Dial() As FarEnd
        ClickDial()
        ' Accept pumps the form's messages while it waits, so the dial can go on while the test
        ' blocks. "DIAL 5551234" must be the first line the form sends.
        Dim far As FarEnd = FarEnd.Accept(exchange)
        Assert.Equal("DIAL 5551234", far.ReadLine())
        WaitForLog(form, "Dialing 5551234 on line 'Office Phone'")
        Return far
    End Function

    <Fact>
    Public Sub DialReachesTheFarEndAndLogsTheAnswerAndTheHangUp()
        ' Leaving the Using block closes the TCP connection. That close is what the "Disconnected"
        ' line after it waits for.
        Using far As FarEnd = Dial()
            far.Send("ANSWER" & vbLf)
            WaitForLog(form, "Connected call to 5551234 on line 'Office Phone', pick up the handset to talk")
        End Using
        WaitForLog(form, "Disconnected call to 5551234 on line 'Office Phone'")
    End Sub

    <Fact>
    Public Sub BusyIsLoggedWithItsReason()
        Using far As FarEnd = Dial()
            far.Send("BUSY" & vbLf)
            ' A BUSY reply ends the call by itself, so this wait comes before the connection is
            ' closed.
            WaitForLog(form, "Disconnected call to 5551234 on line 'Office Phone', the number was busy")
        End Using
    End Sub

    <Fact>
    Public Sub LinesAddedToAndRemovedFromTheFileFollowInTheList()
        Dim lines As ComboBox = Find(Of ComboBox)(form, "comboBoxLine")
        ' The line is appended while the form runs, and no restart follows. WaitFor keeps pumping
        ' messages so the form can pick up the change within 20 seconds.
        File.AppendAllText(config, "line=Fax Modem;" & FreePort() & vbLf)
        WaitFor(Function() Items(lines.Items).Contains("Fax Modem"), "the added line in the list")
        ' A call is dialled on Office Phone first, so removing that entry closes a line that is in
        ' use. That is what produces the LineClosed log line.
        ClickDial()
        ' Every entry except Office Phone is kept, including the exchange entry and the appended
        ' Fax Modem.
        File.WriteAllLines(config, File.ReadAllLines(config).Where(Function(l) Not l.StartsWith("line=Office Phone")))
        WaitForLog(form, "LineClosed event, line 'Office Phone' was forcibly closed by Windows.")
        ' Fax Modem comes after Voice Modem because it was appended at the end of the file.
        WaitFor(Function() Items(lines.Items).SequenceEqual({"Voice Modem", "Fax Modem"}), "the removed line to leave the list")
    End Sub
End Class
