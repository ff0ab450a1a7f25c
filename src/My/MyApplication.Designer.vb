Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TORTERIO.TORTERIOTools.TestForm1
        End Sub
    End Class
End Namespace
