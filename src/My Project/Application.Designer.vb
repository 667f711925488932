Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DXSpotterClient.MainForm
        End Sub
    End Class
End Namespace
