<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(disposing As Boolean)
		Try
			If disposing AndAlso (Not components Is Nothing) Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	#Region "Windows Form Designer generated code"

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.listBoxLog = New System.Windows.Forms.ListBox()
		Me.buttonDial = New System.Windows.Forms.Button()
		Me.textBoxNumber = New System.Windows.Forms.TextBox()
		Me.label3 = New System.Windows.Forms.Label()
		Me.comboBoxLine = New System.Windows.Forms.ComboBox()
		Me.label2 = New System.Windows.Forms.Label()
		Me.comboBoxVoice = New System.Windows.Forms.ComboBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		' 
		' listBoxLog
		' 
		Me.listBoxLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.listBoxLog.FormattingEnabled = True
		Me.listBoxLog.HorizontalScrollbar = True
		Me.listBoxLog.ItemHeight = 16
		Me.listBoxLog.Items.AddRange(New Object() {"Select a line, enter a number and click Dial to place outgoing call."})
		Me.listBoxLog.Location = New System.Drawing.Point(15, 132)
		Me.listBoxLog.Name = "listBoxLog"
		Me.listBoxLog.Size = New System.Drawing.Size(425, 180)
		Me.listBoxLog.TabIndex = 15
		' 
		' buttonDial
		' 
		Me.buttonDial.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.buttonDial.AutoSize = True
		Me.buttonDial.Location = New System.Drawing.Point(365, 91)
		Me.buttonDial.Name = "buttonDial"
		Me.buttonDial.Size = New System.Drawing.Size(75, 27)
		Me.buttonDial.TabIndex = 14
		Me.buttonDial.Text = "Dial"
		Me.buttonDial.UseVisualStyleBackColor = True
		' 
		' textBoxNumber
		' 
		Me.textBoxNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.textBoxNumber.Location = New System.Drawing.Point(164, 93)
		Me.textBoxNumber.Name = "textBoxNumber"
		Me.textBoxNumber.Size = New System.Drawing.Size(195, 22)
		Me.textBoxNumber.TabIndex = 13
		' 
		' label3
		' 
		Me.label3.AutoSize = True
		Me.label3.Location = New System.Drawing.Point(12, 96)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(103, 17)
		Me.label3.TabIndex = 12
		Me.label3.Text = "Number to call:"
		' 
		' comboBoxLine
		' 
		Me.comboBoxLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.comboBoxLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboBoxLine.FormattingEnabled = True
		Me.comboBoxLine.Location = New System.Drawing.Point(164, 56)
		Me.comboBoxLine.Name = "comboBoxLine"
		Me.comboBoxLine.Size = New System.Drawing.Size(276, 24)
		Me.comboBoxLine.TabIndex = 11
		' 
		' label2
		' 
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(12, 59)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(82, 17)
		Me.label2.TabIndex = 10
		Me.label2.Text = "Line to use:"
		' 
		' comboBoxVoice
		' 
		Me.comboBoxVoice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.comboBoxVoice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboBoxVoice.FormattingEnabled = True
		Me.comboBoxVoice.Location = New System.Drawing.Point(164, 18)
		Me.comboBoxVoice.Name = "comboBoxVoice"
		Me.comboBoxVoice.Size = New System.Drawing.Size(276, 24)
		Me.comboBoxVoice.TabIndex = 9
		' 
		' label1
		' 
		Me.label1.AutoSize = True
		Me.label1.Location = New System.Drawing.Point(12, 21)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(146, 17)
		Me.label1.TabIndex = 8
		Me.label1.Text = "Text-to-Speech voice:"
		' 
		' Form1
		' 
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8F, 16F)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(452, 330)
		Me.Controls.Add(Me.listBoxLog)
		Me.Controls.Add(Me.buttonDial)
		Me.Controls.Add(Me.textBoxNumber)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.comboBoxLine)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.comboBoxVoice)
		Me.Controls.Add(Me.label1)
		Me.Name = "Form1"
		Me.Text = "Ougoing Calls Sample"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private WithEvents listBoxLog As System.Windows.Forms.ListBox
	Private WithEvents buttonDial As System.Windows.Forms.Button
	Private WithEvents textBoxNumber As System.Windows.Forms.TextBox
	Private WithEvents label3 As System.Windows.Forms.Label
	Private WithEvents comboBoxLine As System.Windows.Forms.ComboBox
	Private WithEvents label2 As System.Windows.Forms.Label
	Private WithEvents comboBoxVoice As System.Windows.Forms.ComboBox
	Private WithEvents label1 As System.Windows.Forms.Label

	#End Region

End Class
