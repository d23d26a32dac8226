Imports System.Net
Imports System.Net.Sockets

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The first line's port is kept because the tests call it directly and hold it. FreePort only
    ''' finds a port that is free at that moment.
    ''' </summary>
    Private ReadOnly port As Integer = FreePort()
    Private ReadOnly config As String
    Private ReadOnly form As Form

    Public Sub New()
        ' This configuration has no exchange entry; calls come in on the lines' own ports. The two
        ' voices fill the voice list in file order.
        config = WriteConfig("voice=Anna", "voice=David", "line=Voice Modem;" & port, "line=Office Phone;" & FreePort() & ";novoice")
        form = ShowMainForm(New Global.IVR.My.MyApplication(), "002_IVR")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    <Fact>
    Public Sub StartListsTheConfiguredLinesAndVoices()
        Assert.Equal("Voice Modem", Find(Of TextBox)(form, "textBoxLine1").Text)
        Assert.Equal("Office Phone", Find(Of TextBox)(form, "textBoxLine2").Text)
        ' Only two lines are configured, so the third row starts empty until a line is added.
        Assert.Equal("", Find(Of TextBox)(form, "textBoxLine3").Text)
        Assert.Equal({"Anna", "David"}, Items(Find(Of ComboBox)(form, "comboBoxVoice").Items))
    End Sub

    ''' <summary>Opens the row's line and calls its port; the far end has been answered and asked for the PIN.</summary>
    Private Function Answered(ByVal row As Integer, ByVal linePort As Integer) As FarEnd
        ' The row number picks the controls by name: textBoxLine, buttonLine…Open and
        ' buttonLine…Close.
        Find(Of Button)(form, "buttonLine" & row & "Open").PerformClick()
        ' An enabled Close button shows the Open click took effect before anything connects.
        Assert.True(Find(Of Button)(form, "buttonLine" & row & "Close").Enabled)
        ' Calling connects to the line's port and sends "CALL 5551234" as the caller ID.
        Dim far As FarEnd = FarEnd.Calling(linePort, "5551234")
        WaitForLog(form, "Incoming call from 5551234 on line '" & Find(Of TextBox)(form, "textBoxLine" & row).Text & "'.")
        ' The form must answer in this exact order: RING, ANSWER, then the welcome and PIN
        ' prompts.
        Assert.Equal("RING", far.ReadLine())
        Assert.Equal("ANSWER", far.ReadLine())
        Assert.Equal("PLAY welcome.wav 0.2", far.ReadLine())
        Assert.Equal("PLAY askpin.wav 0.2", far.ReadLine())
        Return far
    End Function

    ''' <summary>Enters the PIN, then presses 1: the voice chosen before the call (David) names itself.</summary>
    Private Sub EnterPinAndHearTheChosenVoice(ByVal far As FarEnd)
        ' The digits go without a newline, unlike the ANSWER and BUSY replies elsewhere.
        far.Send("1234")
        WaitForLog(form, "Entered pin: 1234")
        ' ReadUntil skips whatever comes before the menu prompt, so only the menu's arrival is
        ' checked.
        far.ReadUntil("PLAY menu3.wav")
        far.Send("1")
        ' David is the voice because each caller set index 1 on comboBoxVoice before the call.
        Assert.Equal("SPEAK David: You have selected David voice.", far.ReadUntil("SPEAK"))
    End Sub

    <Fact>
    Public Sub TheMenuAnswersThePinAndEachKey()
        Find(Of ComboBox)(form, "comboBoxVoice").SelectedIndex = 1
        Using far As FarEnd = Answered(1, port)
            EnterPinAndHearTheChosenVoice(far)
            far.ReadUntil("PLAY menu3.wav")
            far.Send("2")
            Assert.Equal("SPEAK David: Digits 1 2 3 4", far.ReadUntil("SPEAK"))
            ' Key 2 speaks the PIN and then sends it back as DTMF.
            Assert.Equal("DTMF 1234", far.ReadLine())
            far.ReadUntil("PLAY menu3.wav")
            far.Send("*")
            Assert.Equal("PLAY goodbye.wav 0.2", far.ReadUntil("PLAY goodbye"))
            Assert.Equal("HANGUP", far.ReadLine())
            ' A Nothing from ReadLine means the form has closed the connection after HANGUP.
            Assert.Null(far.ReadLine())
        End Using
        Find(Of Button)(form, "buttonLine1Close").PerformClick()
        Assert.True(Find(Of Button)(form, "buttonLine1Open").Enabled)
        ' With the line closed nothing listens on its port, so connecting fails with a
        ' SocketException.
        Assert.Throws(Of SocketException)(Function() FarEnd.Calling(port, "5551234"))
    End Sub

    <Fact>
    Public Sub ALineAddedAfterTheVoiceWasChosenSpeaksWithIt()
        Find(Of ComboBox)(form, "comboBoxVoice").SelectedIndex = 1
        Dim addedPort As Integer = FreePort()
        ' The appended entry becomes the third line and fills row 3. The test chose the voice
        ' before this line existed.
        IO.File.AppendAllText(config, "line=New Modem;" & addedPort & vbLf)
        WaitFor(Function() Find(Of TextBox)(form, "textBoxLine3").Text = "New Modem", "the added line")
        Using far As FarEnd = Answered(3, addedPort)
            EnterPinAndHearTheChosenVoice(far)
        End Using
    End Sub

    <Fact>
    Public Sub AShortPinIsRefused()
        Using far As FarEnd = Answered(1, port)
            ' Two digits are refused: the nopin prompt and HANGUP follow with nothing else in
            ' between.
            far.Send("12")
            Assert.Equal("PLAY nopin.wav 0.2", far.ReadLine())
            Assert.Equal("HANGUP", far.ReadLine())
        End Using
    End Sub

    <Fact>
    Public Sub AHangUpDuringTheMenuIsLogged()
        Using far As FarEnd = Answered(1, port)
            far.Send("1234")
            far.ReadUntil("PLAY menu3.wav")
        End Using
        WaitForLog(form, "The caller hung up.")
    End Sub

    <Fact>
    Public Sub OpeningALineWhosePortIsTakenLogsTheError()
        ' Holding the port makes the line fail to listen when Open is clicked.
        Dim holder As New TcpListener(IPAddress.Loopback, port)
        holder.Start()
        Try
            Find(Of Button)(form, "buttonLine1Open").PerformClick()
            ' Only the start of the message is matched, up to the port number.
            WaitFor(Function() Items(Find(Of ListBox)(form, "listBoxLog").Items).Any(Function(l) l.StartsWith("TapiError event, line 'Voice Modem'. Can't listen on port " & port)), "the TapiError line")
            ' Open stays enabled because the line never opened.
            Assert.True(Find(Of Button)(form, "buttonLine1Open").Enabled)
        Finally
            ' The port is released even when an assertion fails, so later tests can use it.
            holder.Stop()
        End Try
    End Sub
End Class
