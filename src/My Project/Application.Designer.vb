Namespace My
    ' The program starts on the startup dialog Form1; MainModule.Main runs from its buttons.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Ouka.Form1
        End Sub
    End Class
End Namespace
