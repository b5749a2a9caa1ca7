Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.HorizonUnmanagedMachines.Form1
        End Sub
    End Class
End Namespace
