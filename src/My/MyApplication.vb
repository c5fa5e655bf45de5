Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            ' Start is called on the form before it is assigned as the application's main form.
            Global.PLCAP.MainForm.Start()
            Me.MainForm = Global.PLCAP.MainForm
        End Sub
    End Class
End Namespace
