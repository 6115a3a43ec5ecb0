Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.calbeLia.FolderSpy
        End Sub
    End Class
End Namespace
