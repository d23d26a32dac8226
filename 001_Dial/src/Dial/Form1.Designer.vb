Namespace Dial
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.listBoxLog = New System.Windows.Forms.ListBox
        Me.buttonDisconnect = New System.Windows.Forms.Button
        Me.buttonDial = New System.Windows.Forms.Button
        Me.textBoxNumber = New System.Windows.Forms.TextBox
        Me.label3 = New System.Windows.Forms.Label
        Me.comboBoxLine = New System.Windows.Forms.ComboBox
        Me.label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'listBoxLog
        '
        Me.listBoxLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.listBoxLog.FormattingEnabled = True
        Me.listBoxLog.HorizontalScrollbar = True
        Me.listBoxLog.Items.AddRange(New Object() {"Select a line, enter a number and click Dial to place outgoing call."})
        Me.listBoxLog.Location = New System.Drawing.Point(12, 110)
        Me.listBoxLog.Margin = New System.Windows.Forms.Padding(2)
        Me.listBoxLog.Name = "listBoxLog"
        Me.listBoxLog.Size = New System.Drawing.Size(364, 160)
        Me.listBoxLog.TabIndex = 20
        '
        'buttonDisconnect
        '
        Me.buttonDisconnect.AutoSize = True
        Me.buttonDisconnect.Location = New System.Drawing.Point(204, 70)
        Me.buttonDisconnect.Margin = New System.Windows.Forms.Padding(2)
        Me.buttonDisconnect.Name = "buttonDisconnect"
        Me.buttonDisconnect.Size = New System.Drawing.Size(80, 28)
        Me.buttonDisconnect.TabIndex = 19
        Me.buttonDisconnect.Text = "Disconnect"
        Me.buttonDisconnect.UseVisualStyleBackColor = True
        '
        'buttonDial
        '
        Me.buttonDial.AutoSize = True
        Me.buttonDial.Location = New System.Drawing.Point(108, 70)
        Me.buttonDial.Margin = New System.Windows.Forms.Padding(2)
        Me.buttonDial.Name = "buttonDial"
        Me.buttonDial.Size = New System.Drawing.Size(80, 28)
        Me.buttonDial.TabIndex = 18
        Me.buttonDial.Text = "Dial"
        Me.buttonDial.UseVisualStyleBackColor = True
        '
        'textBoxNumber
        '
        Me.textBoxNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.textBoxNumber.Location = New System.Drawing.Point(108, 40)
        Me.textBoxNumber.Margin = New System.Windows.Forms.Padding(2)
        Me.textBoxNumber.Name = "textBoxNumber"
        Me.textBoxNumber.Size = New System.Drawing.Size(264, 20)
        Me.textBoxNumber.TabIndex = 17
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(10, 44)
        Me.label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(78, 13)
        Me.label3.TabIndex = 16
        Me.label3.Text = "Number to call:"
        '
        'comboBoxLine
        '
        Me.comboBoxLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.comboBoxLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxLine.FormattingEnabled = True
        Me.comboBoxLine.Location = New System.Drawing.Point(108, 10)
        Me.comboBoxLine.Margin = New System.Windows.Forms.Padding(2)
        Me.comboBoxLine.Name = "comboBoxLine"
        Me.comboBoxLine.Size = New System.Drawing.Size(264, 21)
        Me.comboBoxLine.TabIndex = 15
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(12, 14)
        Me.label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(62, 13)
        Me.label2.TabIndex = 14
        Me.label2.Text = "Line to use:"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 280)
        Me.Controls.Add(Me.listBoxLog)
        Me.Controls.Add(Me.buttonDisconnect)
        Me.Controls.Add(Me.buttonDial)
        Me.Controls.Add(Me.textBoxNumber)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.comboBoxLine)
        Me.Controls.Add(Me.label2)
        Me.Name = "Form1"
        Me.Text = "Dial Sample"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents listBoxLog As System.Windows.Forms.ListBox
    Private WithEvents buttonDisconnect As System.Windows.Forms.Button
    Private WithEvents buttonDial As System.Windows.Forms.Button
    Private WithEvents textBoxNumber As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents comboBoxLine As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label

End Class
End Namespace
