Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JalmeNo.F_Main
        End Sub
    End Class
End Namespace
