Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_Eksport_file2FTP.Form1
        End Sub
    End Class
End Namespace
