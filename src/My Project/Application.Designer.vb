Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.EasyTouch_Downloader.Form1
        End Sub
    End Class
End Namespace
