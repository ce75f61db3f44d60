Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' Setting MainForm to a new SydeMex window makes that window the one whose closing ends
        ''' the application.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.SydeMex.SydeMex()
        End Sub
    End Class
End Namespace
