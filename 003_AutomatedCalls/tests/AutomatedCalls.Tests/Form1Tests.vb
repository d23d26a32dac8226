Imports System.Net
Imports System.Net.Sockets

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' A loopback listener on port 0 gets a free port from the system. Its port becomes the
    ''' exchange address that Dial connects to.
    ''' </summary>
    Private ReadOnly exchange As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly form As Form

    Public Sub New()
        exchange.Start()
        ' The path is not kept because these tests never change the file after start-up.
        WriteConfig("exchange=127.0.0.1:" & CType(exchange.LocalEndpoint, IPEndPoint).Port, "voice=Anna", "voice=David",
                    "line=Voice Modem;" & FreePort(), "line=Office Phone;" & FreePort() & ";novoice")
        form = ShowMainForm(New Global.AutomatedCalls.My.MyApplication(), "003_AutomatedCalls")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        exchange.Stop()
    End Sub

    <Fact>
    Public Sub StartListsTheConfiguredLinesAndVoices()
        Assert.Equal({"Voice Modem", "Office Phone"}, Items(Find(Of ComboBox)(form, "comboBoxLine").Items))
        Assert.Equal({"Anna", "David"}, Items(Find(Of ComboBox)(form, "comboBoxVoice").Items))
    End Sub

    ''' <summary>Dials with the David voice; the far end answers and hears the first prompts.</summary>
    Private Function Answered() As FarEnd
        ' Voice Modem, index 0, is used, so the "Disconnected" line names it. Index 1 of the voice
        ' list is David.
        Find(Of ComboBox)(form, "comboBoxLine").SelectedIndex = 0
        Find(Of ComboBox)(form, "comboBoxVoice").SelectedIndex = 1
        Find(Of TextBox)(form, "textBoxNumber").Text = "5551234"
        Find(Of Button)(form, "buttonDial").PerformClick()
        Dim far As FarEnd = FarEnd.Accept(exchange)
        Assert.Equal("DIAL 5551234", far.ReadLine())
        ' The prompts only start after ANSWER. Until then the form sends nothing beyond DIAL.
        far.Send("ANSWER" & vbLf)
        Assert.Equal("PLAY hello.wav 0.2", far.ReadLine())
        Assert.Equal("PLAY press1.wav 0.2", far.ReadLine())
        Return far
    End Function

    <Fact>
    Public Sub PressingOneDeliversTheMessage()
        Using far As FarEnd = Answered()
            far.Send("1")
            Assert.Equal("SPEAK David: You have selected David voice.", far.ReadLine())
            WaitForLog(form, "Message delivered to 5551234.")
            Assert.Equal("PLAY goodbye.wav 0.2", far.ReadLine())
            Assert.Equal("HANGUP", far.ReadLine())
        End Using
        WaitForLog(form, "Disconnected call to 5551234 on line 'Voice Modem'")
    End Sub

    <Fact>
    Public Sub WithoutOneThePromptsRepeatFiveTimes()
        Using far As FarEnd = Answered()
            ' Answered already played the prompts once. This loop of four repeats brings the total
            ' to five.
            For i As Integer = 2 To 5
                far.Send("2")
                Assert.Equal("PLAY hello.wav 0.2", far.ReadLine())
                Assert.Equal("PLAY press1.wav 0.2", far.ReadLine())
            Next
            ' A sixth key that is not 1 ends the call with goodbye and HANGUP instead of more
            ' prompts.
            far.Send("2")
            Assert.Equal("PLAY goodbye.wav 0.2", far.ReadLine())
            Assert.Equal("HANGUP", far.ReadLine())
        End Using
        ' This is checked at once, without waiting, after HANGUP has been read.
        Assert.DoesNotContain("Message delivered to 5551234.", Items(Find(Of ListBox)(form, "listBoxLog").Items))
    End Sub

    <Fact>
    Public Sub AHangUpDuringTheCallIsLogged()
        ' Closing the connection straight after the first prompts, before any key is sent,
        ' triggers the hang-up log line.
        Answered().Dispose()
        WaitForLog(form, "The called party hung up.")
    End Sub
End Class
