Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.RXDataEditor.RXDataEditor
        End Sub
    End Class
End Namespace
