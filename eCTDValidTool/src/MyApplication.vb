Namespace My
    ' Starts with frmMain; the program ends when frmMain closes (the default ShutdownStyle).
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            MainForm = frmMain
        End Sub
    End Class
End Namespace
