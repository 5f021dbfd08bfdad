Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CyclamenTo2ch.MainForm
        End Sub
    End Class
End Namespace
