Namespace My

    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New frmUpdateDatabase
        End Sub
    End Class

End Namespace
