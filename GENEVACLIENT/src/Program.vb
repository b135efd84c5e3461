Module Program
    ' The password form the tray window (config) shows and closes.
    Public mdp As New PasswordForm

    Sub Main()
        Application.Run(mdp)
    End Sub
End Module
