Namespace My

    ''' <summary>
    ''' Names the form that My.Application opens at start.
    ''' </summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CAREWare2FaDesktopClient.Form1
        End Sub
    End Class
End Namespace
