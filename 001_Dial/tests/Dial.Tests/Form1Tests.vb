Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class Form1Tests

    Private config As String

    Private Function Start(ByVal exchangePort As Integer) As Form
        config = WriteConfig("exchange=127.0.0.1:" & exchangePort, "line=Voice Modem;" & FreePort(), "line=Office Phone;" & FreePort() & ";novoice")
        Return ShowMainForm(New Global.My.MyApplication(), "001_Dial")
    End Function

    <Fact>
    Public Sub StartListsTheConfiguredLines()
        Dim form As Form = Start(FreePort())
        Try
            Assert.Equal({"Voice Modem", "Office Phone"}, Items(Find(Of ComboBox)(form, "comboBoxLine")))
        Finally
            form.Close()
        End Try
    End Sub

    Private Function Dial(ByVal form As Form, ByVal exchange As TcpListener) As FarEnd
        Find(Of ComboBox)(form, "comboBoxLine").SelectedIndex = 1
        Find(Of TextBox)(form, "textBoxNumber").Text = "5551234"
        Find(Of Button)(form, "buttonDial").PerformClick()
        Dim far As FarEnd = FarEnd.Accept(exchange)
        Assert.Equal("DIAL 5551234", far.ReadLine())
        WaitForLog(form, "Dialing 5551234 on line 'Office Phone'")
        Return far
    End Function

    <Fact>
    Public Sub DialReachesTheFarEndAndLogsTheAnswerAndTheHangUp()
        Dim exchange As New TcpListener(IPAddress.Loopback, 0)
        exchange.Start()
        Dim form As Form = Start(CType(exchange.LocalEndpoint, IPEndPoint).Port)
        Try
            Using far As FarEnd = Dial(form, exchange)
                far.Send("ANSWER" & vbLf)
                WaitForLog(form, "Connected call to 5551234 on line 'Office Phone', pick up the handset to talk")
            End Using
            WaitForLog(form, "Disconnected call to 5551234 on line 'Office Phone'")
        Finally
            form.Close()
            exchange.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub BusyIsLoggedWithItsReason()
        Dim exchange As New TcpListener(IPAddress.Loopback, 0)
        exchange.Start()
        Dim form As Form = Start(CType(exchange.LocalEndpoint, IPEndPoint).Port)
        Try
            Using far As FarEnd = Dial(form, exchange)
                far.Send("BUSY" & vbLf)
                WaitForLog(form, "Disconnected call to 5551234 on line 'Office Phone', the number was busy")
            End Using
        Finally
            form.Close()
            exchange.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LinesAddedToAndRemovedFromTheFileFollowInTheList()
        Dim form As Form = Start(FreePort())
        Dim lines As ComboBox = Find(Of ComboBox)(form, "comboBoxLine")
        Try
            File.AppendAllText(config, "line=Fax Modem;" & FreePort() & vbLf)
            WaitFor(Function() Items(lines).Contains("Fax Modem"), "the added line in the list")
            lines.SelectedIndex = 1
            Find(Of TextBox)(form, "textBoxNumber").Text = "5551234"
            Find(Of Button)(form, "buttonDial").PerformClick()
            File.WriteAllLines(config, File.ReadAllLines(config).Where(Function(l) Not l.StartsWith("line=Office Phone")))
            WaitForLog(form, "LineClosed event, line 'Office Phone' was forcibly closed by Windows.")
            WaitFor(Function() Items(lines).SequenceEqual({"Voice Modem", "Fax Modem"}), "the removed line to leave the list")
        Finally
            form.Close()
        End Try
    End Sub
End Class
