Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Check_Display_Gamma.Form1
        End Sub
    End Class
End Namespace
