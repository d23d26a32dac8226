Imports Traysoft.AddTapi

Namespace Dial
''' <summary>
''' Windows Forms dialer that places and hangs up voice calls through TapiApp, lists the available
''' lines in a combo box and writes call and line events to a log list box.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' Initialization must succeed before the handlers are attached and before
            ' TapiApp.Lines is read; any failure closes the form instead of leaving it without a
            ' line list.
            TapiApp.Initialize("Dial")

            AddHandler TapiApp.TapiError, AddressOf Me.OnTapiError
            AddHandler TapiApp.LineAdded, AddressOf Me.OnLineAdded
            AddHandler TapiApp.LineClosed, AddressOf Me.OnLineClosed
            AddHandler TapiApp.LineRemoved, AddressOf Me.OnLineRemoved
            AddHandler TapiApp.CallConnected, AddressOf Me.OnCallConnected
            AddHandler TapiApp.CallDisconnected, AddressOf Me.OnCallDisconnected


            ' Fills the combo box once at startup; the line events below rebuild it whenever the
            ' set of lines changes.
            UpdateLinesCombobox()

        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Pairs with the Initialize call in Form1_Load; errors are only shown, because the
            ' form is already closing.
            TapiApp.Shutdown()
        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub buttonDial_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDial.Click
        ' The combo box holds TapiLine objects added by UpdateLinesCombobox, so the cast always
        ' matches; SelectedItem is Nothing when no line is chosen.
        Dim line As TapiLine = DirectCast(comboBoxLine.SelectedItem, TapiLine)
        If line Is Nothing Then
            MessageBox.Show("Please select a line first.")
            Return
        End If

        Dim number As String = textBoxNumber.Text
        ' An empty number box stops the dial before the line is touched.
        If number Is Nothing Or number.Length = 0 Then
            MessageBox.Show("Please enter a number to call.")
            Return
        End If

        Try
            ' The line is opened on the first dial only and then stays open, so later dials on the
            ' same line skip this step.
            If Not line.IsOpen Then
                line.Open(False, Nothing, TapiMediaMode.InteractiveVoice)
            End If

            ' Dial only starts the call; whether it connects or fails is reported later through
            ' OnCallConnected or OnCallDisconnected, so the log says "Dialing" and not
            ' "Connected".
            line.Dial(number, False)

            Dim msg As String = String.Format("Dialing {0} on line '{1}'", number, line.Name)
            AddToLog(msg)

        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub buttonDisconnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDisconnect.Click
        Dim line As TapiLine = DirectCast(comboBoxLine.SelectedItem, TapiLine)
        If line Is Nothing Then
            Return
        End If

        Try
            ' Only calls on the selected line are considered, and calls already Disconnected or
            ' Idle are skipped, so pressing the button twice does not disconnect a call again.
            For Each call_ As TapiCall In line.Calls
                If call_.State <> TapiCallState.Disconnected And call_.State <> TapiCallState.Idle Then
                    Dim msg As String = String.Format("Disconnecting call to {0} on line '{1}'", call_.CalledID, line.Name)
                    AddToLog(msg)
                    call_.Disconnect()
                End If
            Next
        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Tapi events handling"
    Private Sub OnCallConnected(ByVal sender As Object, ByVal args As TapiEventArgs)
        Dim number As String = args.Call.CalledID

        Dim msg As String = String.Format("Connected call to {0} on line '{1}', pick up the handset to talk", number, args.Line.Name)
        AddToLog(msg)
    End Sub

    Private Sub OnCallDisconnected(ByVal sender As Object, ByVal args As TapiEventArgs)
        Dim number As String = args.Call.CalledID

        Dim msg As String = String.Format("Disconnected call to {0} on line '{1}'", number, args.Line.Name)
        ' Only these four modes add a reason; any other mode, such as a normal hang-up, leaves the
        ' message without a suffix. For example, a busy number logs "Disconnected call to 555 on
        ' line 'X', the number was busy".
        Select Case args.Call.DisconnectMode
            Case TapiDisconnectMode.Busy
                msg += ", the number was busy"
            Case TapiDisconnectMode.NoAnswer
                msg += ", there was no answer"
            Case TapiDisconnectMode.NoDialtone
                msg += ", there was no dialtone"
            Case TapiDisconnectMode.Error
                msg += ", an error occurred"
        End Select
        AddToLog(msg)

        Try
            args.Call.Disconnect()
        Catch ex As TapiException
            MessageBox.Show(ex.Message, "TapiException!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnTapiError(ByVal sender As Object, ByVal args As TapiErrorEventArgs)
        Dim line As TapiLine = args.Line

        Dim msg As String
        ' Errors that are not tied to a line arrive with Line set to Nothing, so the line name is
        ' left out of the message.
        If line IsNot Nothing Then
            msg = String.Format("TapiError event, line '{0}'. {1}", line.Name, args.Message)
        Else
            msg = String.Format("TapiError event. {0}", args.Message)
        End If

        AddToLog(msg)
    End Sub

    Private Sub OnLineAdded(ByVal sender As Object, ByVal args As TapiEventArgs)
        UpdateLinesCombobox()
    End Sub

    ''' <summary>
    ''' After a forced close the line is still listed but is no longer open, so the next dial on it
    ''' goes through the Open branch again.
    ''' </summary>
    Private Sub OnLineClosed(ByVal sender As Object, ByVal args As TapiEventArgs)
        Dim msg As String = String.Format("LineClosed event, line '{0}' was forcibly closed by Windows.", args.Line.Name)
        AddToLog(msg)
        UpdateLinesCombobox()
    End Sub

    Public Sub OnLineRemoved(ByVal sender As Object, ByVal args As TapiEventArgs)
        UpdateLinesCombobox()
    End Sub
#End Region

#Region "Helper functions"
    Private Sub AddToLog(ByVal msg As String)
        ' Items.Add returns the new entry's index; setting TopIndex to it scrolls the list so the
        ' latest message is visible.
        Dim index As Integer = listBoxLog.Items.Add(msg)
        listBoxLog.TopIndex = index
    End Sub

    Private Sub UpdateLinesCombobox()
        ' Clearing the items also drops the current selection, so after any line event the user
        ' must pick a line again before dialing or disconnecting.
        comboBoxLine.Items.Clear()

        For Each line As TapiLine In TapiApp.Lines
            comboBoxLine.Items.Add(line)
        Next
    End Sub
#End Region

End Class
End Namespace
