Imports System.Threading
Imports Traysoft.AddTapi

Public Class Form1

    Public Delegate Sub AddListItem(ByVal item As String)

    ''' <summary>
    ''' Created in Form1_Load before TapiApp.Initialize, so it already exists when the first
    ''' call handler needs to write to the log.
    ''' </summary>
    Private m_addToLogDelegate As AddListItem

    '************************************************
    '          TAPI event handlers
    '************************************************

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Create an AddListItem delegate that links to
        ' the "AddToLog" function

        m_addToLogDelegate = New AddListItem(AddressOf Me.AddToLog)

        Try
            ' Initialize the TapiApp class object.

            TapiApp.Initialize("IVR Sample")

            ' Set the event handlers

            AddHandler TapiApp.TapiError, New TapiErrorEventHandler(AddressOf OnTapiError)
            AddHandler TapiApp.LineAdded, New TapiEventHandler(AddressOf OnLineAdded)
            AddHandler TapiApp.LineClosed, New TapiEventHandler(AddressOf OnLineClosed)
            AddHandler TapiApp.LineRemoved, New TapiEventHandler(AddressOf OnLineRemoved)
            AddHandler TapiApp.IncomingCall, New TapiEventHandler(AddressOf OnIncomingCall)

            '      Fill a combobox with installed voices

            For Each voice As TapiVoice In TapiApp.Voices
                ' The items are TapiVoice objects, not names.
                ' comboBoxVoice_SelectedIndexChanged casts SelectedItem back to TapiVoice, so
                ' anything added here must stay that type.
                comboBoxVoice.Items.Add(voice)
            Next

            '      Initialize controls

            UpdateFormControls()
        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            ' Closing the form raises FormClosed, which calls TapiApp.Shutdown even though
            ' initialization did not finish.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Me.Close()
        End Try
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Errors from Shutdown are only shown, never rethrown, so closing the form always
        ' completes.
        Try
            ' Deinitialize the TapiApp class object
            TapiApp.Shutdown()
        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per answered call and blocks until the caller leaves. The Finally below
    ''' disconnects the call on every path: early return, hang-up or any exception.
    ''' </summary>
    Private Sub CallHandler(ByVal objCall As TapiCall)
        Try
            '  CallHandler can block the calling thread and do whatever
            '  it wants to the call. In this case, we play wavs
            '  with menu options and wait for the user to press
            '  a key.

            Dim strDigit As String
            Dim strPin As String
            Dim strMsg As String

            Try
                ' Log the answered call
                strMsg = String.Format("Answered call from {0}.",
                         objCall.CallerID)

                ' Invoke runs AddToLog on the thread that owns the list box, because this
                ' handler blocks for the whole call. Every log write in this method goes
                ' through the delegate the same way.
                listBoxLog.Invoke(m_addToLogDelegate,
                                  New Object() {strMsg})

                '  Play a welcome message
                objCall.Play("..\..\Wavs\welcome.wav")

                '  Wait for the welcome message to be played
                objCall.WaitUntilDone(10)

                ' Ask caller to press a pin code
                objCall.Play("..\..\Wavs\askpin.wav")

                '  Gather up to 4 digits within 20 secs with 5secs timeout
                strPin = objCall.GatherDigits(4, Nothing, 20, 5)

                '  Check if four digits were entered
                If strPin Is Nothing OrElse
                    strPin.Length < 4 Then
                    '  No valid pin was entered, tell
                    ' the caller we're giving up

                    objCall.Play("..\..\Wavs\nopin.wav")
                    objCall.WaitUntilDone(10)
                    ' Returning here still runs the outer Finally, so the call is
                    ' disconnected.
                    Return
                End If

                '  Report the result
                strMsg = String.Format("Entered pin: {0}",
                                        strPin)
                listBoxLog.Invoke(m_addToLogDelegate,
                                  New Object() {strMsg})

                ' Only "*" ends the loop. On a timeout strDigit is Nothing, which Visual Basic
                ' compares as an empty string, so the menu plays again. Keys other than 1, 2
                ' and * also just replay the menu.
                Do
                    '  Play the menu options
                    objCall.Play("..\..\Wavs\menu1.wav")
                    objCall.Play("..\..\Wavs\menu2.wav")
                    objCall.Play("..\..\Wavs\menu3.wav")

                    '  Wait for the user to press a key within 20 secs
                    strDigit = objCall.WaitForDigit(20)

                    '  Check the result and play the response
                    If strDigit IsNot Nothing Then
                        Select Case strDigit
                            Case "1"

                                ' SpeechVoice is set only from the voice combo box. It can be
                                ' Nothing until the operator picks a voice.
                                If objCall.Line.SpeechVoice IsNot Nothing Then
                                    strMsg = String.Format("You have selected {0} voice.",
                                    objCall.Line.SpeechVoice.Name)
                                Else
                                    strMsg = "You have selected default computer voice."
                                End If

                                objCall.Speak(strMsg, True)

                            Case "2"

                                objCall.Speak("Digits 1 2 3 4", True)
                                ' The tones start only after the spoken text finishes or 10
                                ' seconds pass, so the speech and the tones do not overlap.
                                objCall.WaitUntilDone(10)
                                ' Generate digits. The digits will be played
                                ' through the line to the user, like pressing
                                ' a keypad.
                                objCall.GenerateDigits("1234")

                                ' Give it some time before playing another
                                ' message.
                                Thread.Sleep(3000)
                        End Select
                    End If

                Loop While strDigit <> "*"

                '  Say goodbye
                objCall.Play("..\..\Wavs\goodbye.wav", True)

                '  Wait for the user to hear the message,
                '  block until done or 10 seconds timeout
                objCall.WaitUntilDone(10)
            Catch ex As TapiDisconnectException
                '  Oh, oh, the user hung up
                listBoxLog.Invoke(m_addToLogDelegate,
                                  New Object() {"The caller hung up."})
            Catch ex As Exception
                '  Something went wrong
                strMsg = String.Format("Exception in CallHandler! {0}",
                            ex.Message)
                listBoxLog.Invoke(m_addToLogDelegate,
                                  New Object() {strMsg})
            End Try
        Finally
            '  Disconnect the call
            objCall.Disconnect()
        End Try

        '  Now return.
    End Sub

    '************************************************
    '           Helper functions
    '************************************************

    Private Sub OpenLine(ByVal lineIndex As Integer)
        Try
            ' Lines can be removed after the buttons were enabled, so an index past the end is
            ' ignored. Callers pass only 0 to 4.
            If lineIndex >= TapiApp.Lines.Count Then
                Return
            End If

            Dim objLine As TapiLine = TapiApp.Lines(lineIndex)

            ' Checked before Open, so a line without voice support is never opened and no
            ' handler is attached to it.
            If objLine.SupportsVoice = False Then
                '  This line doesn't have a voice-
                '  enabled driver (or is not a modem at all)
                MessageBox.Show("This line does not support " &
                "audio playback/recording and cannot be " &
                "used to play messages to the callers. " &
                "If this is a voice modem, make sure you " &
                "have installed TAPI-compatible voice " &
                "driver for the modem.")

                Return
            End If

            ' Every call answered on this line is handed to CallHandler. The ring count is
            ' applied right after opening. The rings control also updates every line whenever
            ' its value changes.
            objLine.Open(True, New TapiCallHandler(AddressOf CallHandler))

            ' Set the # of rings to wait before answering
            ' this particular line

            objLine.RingsToAnswer = Convert.ToInt32(
                                    numericUpDownRings.Value)
            objLine.SpeechVoice = CType(comboBoxVoice.SelectedItem, TapiVoice)

            ' Swaps which of this line's Open and Close buttons is enabled.
            UpdateFormControls()
        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    Private Sub CloseLine(ByVal lineIndex As Integer)
        Try
            If lineIndex >= TapiApp.Lines.Count Then
                Return
            End If

            Dim objLine As TapiLine = TapiApp.Lines(lineIndex)

            ' UpdateFormControls runs only if Close returns without throwing. After an
            ' exception the buttons keep their previous state.
            objLine.Close()

            UpdateFormControls()

        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    Private Sub OnTapiError(ByVal sender As Object, ByVal args As TapiErrorEventArgs)
        Dim msg As String

        If args.Line IsNot Nothing Then
            msg = String.Format("TapiError event, line '{0}'. {1}",
                            args.Line.Name, args.Message)
        Else
            msg = String.Format("TapiError event. {0}",
                args.Message)
        End If

        AddToLog(msg)
    End Sub

    Private Sub OnLineAdded(ByVal sender As Object, ByVal args As TapiEventArgs)
        '  New line has been added to TAPI, so we can
        '  update UI controls.

        UpdateFormControls()
    End Sub

    Private Sub OnLineClosed(ByVal sender As Object, ByVal args As TapiEventArgs)
        '  The line was forcibly closed by TAPI.

        Dim msg As String = String.Format(
            "LineClosed event, line '{0}' " &
            "was forcibly closed by Windows.",
                            args.Line.Name)
        ' After a forced close the row is refreshed, which re-enables Open for the line.
        AddToLog(msg)

        UpdateFormControls()
    End Sub

    Private Sub OnLineRemoved(ByVal sender As Object, ByVal args As TapiEventArgs)
        '  Line has been removed
        UpdateFormControls()
    End Sub

    Private Sub OnIncomingCall(ByVal sender As Object,
                                ByVal args As TapiEventArgs)
        Dim msg As String = String.Format(
                "Incoming call from {0} on line '{1}'.",
                args.Call.CallerID,
                args.Line.Name)

        AddToLog(msg)
    End Sub

    '************************************************
    '           UI updating functions
    '************************************************

    Private Sub UpdateFormControls()
        ' Only the first five TAPI lines get a row; any others are never shown. Each row is
        ' cleared and both buttons disabled first. A row with no line behind it stays blank,
        ' with Open and Close both off.
        Dim objLine As TapiLine

        '  Line 1

        textBoxLine1.Text = ""
        buttonLine1Open.Enabled = False
        buttonLine1Close.Enabled = False

        If TapiApp.Lines.Count >= 1 Then
            objLine = TapiApp.Lines(0)

            textBoxLine1.Text = objLine.Name

            If objLine.IsOpen Then
                ' Line is opened
                buttonLine1Close.Enabled = True
            Else
                ' Line is closed
                buttonLine1Open.Enabled = True
            End If
        End If

        '  Line 2

        textBoxLine2.Text = ""
        buttonLine2Open.Enabled = False
        buttonLine2Close.Enabled = False

        If TapiApp.Lines.Count >= 2 Then
            objLine = TapiApp.Lines(1)

            textBoxLine2.Text = objLine.Name

            If objLine.IsOpen Then
                ' Line is opened
                buttonLine2Close.Enabled = True
            Else
                ' Line is closed
                buttonLine2Open.Enabled = True
            End If
        End If

        '  Line 3

        textBoxLine3.Text = ""
        buttonLine3Open.Enabled = False
        buttonLine3Close.Enabled = False

        If TapiApp.Lines.Count >= 3 Then
            objLine = TapiApp.Lines(2)

            textBoxLine3.Text = objLine.Name

            If objLine.IsOpen Then
                ' Line is opened
                buttonLine3Close.Enabled = True
            Else
                ' Line is closed
                buttonLine3Open.Enabled = True
            End If
        End If

        '  Line 4

        textBoxLine4.Text = ""
        buttonLine4Open.Enabled = False
        buttonLine4Close.Enabled = False

        If TapiApp.Lines.Count >= 4 Then
            objLine = TapiApp.Lines(3)

            textBoxLine4.Text = objLine.Name

            If objLine.IsOpen Then
                ' Line is opened
                buttonLine4Close.Enabled = True
            Else
                ' Line is closed
                buttonLine4Open.Enabled = True
            End If
        End If

        '  Line 5

        textBoxLine5.Text = ""
        buttonLine5Open.Enabled = False
        buttonLine5Close.Enabled = False

        If TapiApp.Lines.Count >= 5 Then
            objLine = TapiApp.Lines(4)

            textBoxLine5.Text = objLine.Name

            If objLine.IsOpen Then
                ' Line is opened
                buttonLine5Close.Enabled = True
            Else
                ' Line is closed
                buttonLine5Open.Enabled = True
            End If
        End If
    End Sub

    Private Sub comboBoxVoice_SelectedIndexChanged(
                              ByVal sender As Object, ByVal e As EventArgs) Handles comboBoxVoice.SelectedIndexChanged
        ' Set the voice to be used by Speak method
        ' of TapiCall
        For Each objLine As TapiLine In TapiApp.Lines
            ' Applied to every line, open or closed, so a line opened later keeps the chosen
            ' voice. The list is a DropDownList, so the selection is always one of the added
            ' TapiVoice items.
            objLine.SpeechVoice =
                CType(comboBoxVoice.SelectedItem, TapiVoice)
        Next
    End Sub

    Private Sub numericUpDownRings_ValueChanged(
                               ByVal sender As Object, ByVal e As EventArgs) Handles numericUpDownRings.ValueChanged
        '  Set the number of rings to wait before answering.

        For Each objLine As TapiLine In TapiApp.Lines
            ' The designer limits the control to whole numbers from 0 to 50, so
            ' Convert.ToInt32 cannot lose a fraction or overflow.
            objLine.RingsToAnswer =
                 Convert.ToInt32(numericUpDownRings.Value)
        Next
    End Sub

    Private Sub AddToLog(ByVal msg As String)
        ' Add a message to the list control

        Dim nItem As Integer = listBoxLog.Items.Add(msg)
        ' Scrolls so the newest entry is visible.
        listBoxLog.TopIndex = nItem
    End Sub

    Private Sub buttonLine1Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine1Open.Click
        Me.OpenLine(0)
    End Sub

    Private Sub buttonLine2Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine2Open.Click
        Me.OpenLine(1)
    End Sub

    Private Sub buttonLine3Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine3Open.Click
        Me.OpenLine(2)
    End Sub

    Private Sub buttonLine4Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine4Open.Click
        Me.OpenLine(3)
    End Sub

    Private Sub buttonLine5Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine5Open.Click
        Me.OpenLine(4)
    End Sub

    Private Sub buttonLine1Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine1Close.Click
        Me.CloseLine(0)
    End Sub

    Private Sub buttonLine2Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine2Close.Click
        Me.CloseLine(1)
    End Sub

    Private Sub buttonLine3Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine3Close.Click
        Me.CloseLine(2)
    End Sub

    Private Sub buttonLine4Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine4Close.Click
        Me.CloseLine(3)
    End Sub

    Private Sub buttonLine5Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonLine5Close.Click
        Me.CloseLine(4)
    End Sub
End Class
