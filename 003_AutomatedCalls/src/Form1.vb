Imports Traysoft.AddTapi

Partial Public Class Form1
	Inherits Form

	Public Sub New()

		InitializeComponent()

	End Sub

	Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' CallHandler logs through this delegate, so it must exist before any call can connect.
		m_addToLogDelegate = New AddListItem(AddressOf Me.AddToLog)
		Try
			TapiApp.Initialize("AutomatedCalls")
			AddHandler TapiApp.TapiError, AddressOf Me.OnTapiError
			AddHandler TapiApp.LineAdded, AddressOf Me.OnLineAdded
			AddHandler TapiApp.LineClosed, AddressOf Me.OnLineClosed
			AddHandler TapiApp.LineRemoved, AddressOf Me.OnLineRemoved
			AddHandler TapiApp.CallDisconnected, AddressOf Me.OnCallDisconnected

			Dim voice As TapiVoice
			For Each voice In TapiApp.Voices
				comboBoxVoice.Items.Add(voice)
			Next
			Me.UpdateLinesCombobox()
		Catch ex As TapiException
			MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
			' Closing raises FormClosed, so TapiApp.Shutdown still runs after a failed start.
			Me.Close()
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Me.Close()
		End Try
	End Sub

	Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
		Try
			' NOTE: TapiApp.Shutdown() must be called before the program exits.
			TapiApp.Shutdown()
		Catch ex As TapiException
			MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub buttonDial_Click(sender As Object, e As EventArgs) Handles buttonDial.Click
		' SelectedItem is Nothing when no line is chosen, which the check below handles.
		Dim line As TapiLine = DirectCast(comboBoxLine.SelectedItem, TapiLine)
		If line Is Nothing Then
			MessageBox.Show("Please select a line first.")
			Return
		End If
		Dim number As String = textBoxNumber.Text
		If number Is Nothing Or number.Length = 0 Then
			MessageBox.Show("Please enter a number to call.")
			Return
		End If

		Try
			If line.SupportsVoice = False Then
				MessageBox.Show("This line does not support audio playback/recording and cannot be used to play wav files." & vbCrLf & "If this is a voice modem, make sure you have installed " & _
					"TAPI-compatible voice driver for the modem." & vbCrLf & vbCrLf & _
					"Outgoing call will be placed in interactive mode and terminated 30 seconds after the call is connected.")
			End If

			' The line is opened only once, so the call handler passed here serves every later
			' dial on this line.
			If line.IsOpen = False Then
				' Prepare the line for placing outgoing calls. Supply address of the 
				' call handler function that will be invoked by the TapiApp as soon as
				' the call is connected.
				line.Open(False, New TapiCallHandler(AddressOf Me.CallHandler))
			End If

			' If the line supports audio playback, select the chosen voice.
			line.SpeechVoice = DirectCast(comboBoxVoice.SelectedItem, TapiVoice)

			' Set up the Timeout property of the line so that it will log an error
			' in case the called party does not answer in the specified time.
			line.NoAnswerTimeout = 30
			' Dial the number.
			line.Dial(number, False)

			' Keep the record in log.
			Dim message As String = String.Format("Dialing {0} on line '{1}'", number, line.Name)
			Me.AddToLog(message)
		Catch ex As TapiException
			MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	''' <summary>
	''' Runs once per connected call and blocks for as long as the call lasts, so the log is reached
	''' only through Invoke, which touches the list box on its owning thread. Whatever path it
	''' takes, Finally hangs up.
	''' </summary>
	Private Sub CallHandler(objCall As TapiCall)
		Try
			Dim message As String = String.Format("Connected call to {0}.", objCall.CalledID)
			listBoxLog.Invoke(m_addToLogDelegate, New Object() {message})

			If objCall.Line.SupportsVoice = False Then
				' If the line does not support audio playback, no greeting will be played.
				' In this sample, we will simply disconnect after 30 seconds.
				System.Threading.Thread.Sleep(30000)
			Else
				' First, play a greeting to your callers.
				For i As Integer = 1 To 5
					' You can play wav file, text-to-speech message or a file with saved text-to-speech events.
					objCall.Play("..\..\Wavs\hello.wav")
					objCall.Play("..\..\Wavs\press1.wav")

					' Collect callers input for 10 seconds. If the caller presses some digits,
					' method below will return as soon as they were collected (without waiting
					' until 10 seconds end.).
					' Here, we are asking the caller to press 1 and will act on response. You can
					' collect combinations of digits, but it will make your application more
					' complex.
					Dim input As String = objCall.WaitForDigit(10)

					' Depending on Caller's input, do something
					If input = "1" Then
						' Speak the confirmation message by the voice you have selected in the combo box
						' above and then log the event.
						If objCall.Line.SpeechVoice IsNot Nothing Then
							message = String.Format("You have selected {0} voice.", objCall.Line.SpeechVoice.Name)
						Else
							message = "You have selected default computer voice."
						End If
						objCall.Speak(message, True)
						objCall.WaitUntilDone(10)

						message = String.Format("Message delivered to {0}.", objCall.CalledID)
						listBoxLog.Invoke(m_addToLogDelegate, New Object() {message})
						' Stop prompting once the confirmation has been spoken; any other input,
						' or none, plays the prompts again.
						Exit For
					End If
				Next

				' Play goodbye message.
				' Note - if the remote party hangs up in the middle of the goodbye message,
				' TapiDisconnectException will no be thrown.
				objCall.Play("..\..\Wavs\goodbye.wav", True)
				' Waits at most 10 seconds for the goodbye before Finally disconnects.
				objCall.WaitUntilDone(10)
			End If
		Catch ex As TapiDisconnectException
			' A hang-up during the prompts or the confirmation ends up here; the goodbye is then
			' skipped.
			listBoxLog.Invoke(m_addToLogDelegate, New Object() {"The called party hung up."})
		Catch ex As Exception
			Dim message As String = String.Format("Exception in CallHandler! {0}", ex.Message)
			listBoxLog.Invoke(m_addToLogDelegate, New Object() {message})
		Finally
			' Disconnect the call (unless it has already been disconnected by the remote party).
			objCall.Disconnect()
		End Try
	End Sub

	Private Sub OnCallDisconnected(sender As Object, args As TapiEventArgs)
		' TapiEventArgs::Call is an object pointing to the call that has been disconnected.
		' Call.DisconnectMode will have one of values explaining the reason: either remote
		' party hung up, or no dialtone, or etc...
		' TapiEventArgs::Line is an object pointing to the line on which the call was made.
		Dim message As String = String.Format("Disconnected call to {0} on line '{1}'", _
			args.Call.CalledID, args.Line.Name)
		' Other disconnect modes, such as a normal hang-up, are logged without a reason.
		Select Case args.Call.DisconnectMode
			Case TapiDisconnectMode.Busy
				message += ", the number was busy"
			Case TapiDisconnectMode.NoAnswer
				message += ", there was no answer"
			Case TapiDisconnectMode.NoDialtone
				message += ", there was no dialtone"
			Case TapiDisconnectMode.Error
				message += ", an error occurred"
		End Select
		Me.AddToLog(message)
	End Sub

	Private Sub OnTapiError(sender As Object, args As TapiErrorEventArgs)
		Dim message As String
		If args.Line IsNot Nothing Then
			message = String.Format("TapiError event, line '{0}'. {1}", args.Line.Name, args.Message)
		Else
			message = String.Format("TapiError event. {0}", args.Message)
		End If
		Me.AddToLog(message)
	End Sub

	Private Sub OnLineAdded(sender As Object, args As TapiEventArgs)
		Me.UpdateLinesCombobox()
	End Sub

	Private Sub OnLineClosed(sender As Object, args As TapiEventArgs)
		Dim message As String = String.Format("LineClosed event, line '{0}' was forcibly closed by Windows.", args.Line.Name)
		Me.AddToLog(message)
		' After the line was closed, it can be re-opened only when 
		' there are no active calls using this line.
		Me.UpdateLinesCombobox()
	End Sub

	Public Sub OnLineRemoved(sender As Object, args As TapiEventArgs)
		Me.UpdateLinesCombobox()
	End Sub

	Private Sub AddToLog(msg As String)
		' Add returns the new item's index; setting TopIndex to it scrolls so the latest entry
		' stays visible.
		Dim itemIndex As Integer = listBoxLog.Items.Add(msg)
		listBoxLog.TopIndex = itemIndex
	End Sub

	Private Sub UpdateLinesCombobox()
		' The list is rebuilt from scratch, so removed lines drop out, but the current selection
		' is lost.
		comboBoxLine.Items.Clear()
		Dim line As TapiLine
		For Each line In TapiApp.Lines
			comboBoxLine.Items.Add(line)
		Next
	End Sub

	Public Delegate Sub AddListItem(item As String)
	Private m_addToLogDelegate As AddListItem

End Class
