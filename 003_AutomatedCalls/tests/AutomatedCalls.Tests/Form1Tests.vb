Imports System.Net
Imports System.Net.Sockets

Public Class Form1Tests

    Private ReadOnly exchange As New TcpListener(IPAddress.Loopback, 0)

    Private Function Start() As Form
        exchange.Start()
        WriteConfig("exchange=127.0.0.1:" & CType(exchange.LocalEndpoint, IPEndPoint).Port, "voice=Anna", "voice=David",
                    "line=Voice Modem;" & FreePort(), "line=Office Phone;" & FreePort() & ";novoice")
        Return ShowMainForm(New Global.AutomatedCalls.My.MyApplication(), "003_AutomatedCalls")
    End Function

    <Fact>
    Public Sub StartListsTheConfiguredLinesAndVoices()
        Dim form As Form = Start()
        Try
            Assert.Equal({"Voice Modem", "Office Phone"}, Items(Find(Of ComboBox)(form, "comboBoxLine")))
            Assert.Equal({"Anna", "David"}, Items(Find(Of ComboBox)(form, "comboBoxVoice")))
        Finally
            form.Close()
            exchange.Stop()
        End Try
    End Sub

    ''' <summary>Dials with the David voice; the far end answers and hears the first prompts.</summary>
    Private Function Answered(ByVal form As Form) As FarEnd
        Find(Of ComboBox)(form, "comboBoxLine").SelectedIndex = 0
        Find(Of ComboBox)(form, "comboBoxVoice").SelectedIndex = 1
        Find(Of TextBox)(form, "textBoxNumber").Text = "5551234"
        Find(Of Button)(form, "buttonDial").PerformClick()
        Dim far As FarEnd = FarEnd.Accept(exchange)
        Assert.Equal("DIAL 5551234", far.ReadLine())
        far.Send("ANSWER" & vbLf)
        Assert.Equal("PLAY hello.wav 0.2", far.ReadLine())
        Assert.Equal("PLAY press1.wav 0.2", far.ReadLine())
        Return far
    End Function

    <Fact>
    Public Sub PressingOneDeliversTheMessage()
        Dim form As Form = Start()
        Try
            Using far As FarEnd = Answered(form)
                far.Send("1")
                Assert.Equal("SPEAK David: You have selected David voice.", far.ReadLine())
                WaitForLog(form, "Message delivered to 5551234.")
                Assert.Equal("PLAY goodbye.wav 0.2", far.ReadLine())
                Assert.Equal("HANGUP", far.ReadLine())
            End Using
            WaitForLog(form, "Disconnected call to 5551234 on line 'Voice Modem'")
        Finally
            form.Close()
            exchange.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutOneThePromptsRepeatFiveTimes()
        Dim form As Form = Start()
        Try
            Using far As FarEnd = Answered(form)
                For i As Integer = 2 To 5
                    far.Send("2")
                    Assert.Equal("PLAY hello.wav 0.2", far.ReadLine())
                    Assert.Equal("PLAY press1.wav 0.2", far.ReadLine())
                Next
                far.Send("2")
                Assert.Equal("PLAY goodbye.wav 0.2", far.ReadLine())
                Assert.Equal("HANGUP", far.ReadLine())
            End Using
            Assert.DoesNotContain("Message delivered to 5551234.", Items(Find(Of ListBox)(form, "listBoxLog")))
        Finally
            form.Close()
            exchange.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AHangUpDuringTheCallIsLogged()
        Dim form As Form = Start()
        Try
            Answered(form).Dispose()
            WaitForLog(form, "The called party hung up.")
        Finally
            form.Close()
            exchange.Stop()
        End Try
    End Sub
End Class
