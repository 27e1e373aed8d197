Namespace My
    ' Names the form that the application framework starts with.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.RUIS_Database_Converter_v2._3.Form1
        End Sub
    End Class
End Namespace
