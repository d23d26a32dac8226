Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AutomatedCalls.Form1
        End Sub
    End Class
End Namespace
