Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Names Form1 as the window that the compiler's Sub Main opens.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.GeocodeApp.Form1
        End Sub
    End Class
End Namespace
