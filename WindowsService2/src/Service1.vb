' Le service : au démarrage, charge les fichiers de Geneva et teste la connexion au serveur ;
' à l'arrêt, enregistre la liste des machines et les paramètres.
Public Class Service1
    Inherits ServiceBase

    Public Shared Sub Main()
        ServiceBase.Run(New Service1)
    End Sub

    Protected Overrides Sub OnStart(args() As String)
        EventLog1 = New EventLog("Application", ".", "GENEVA")
        ' The four loaders run left to right as the message is built, so parameters load before
        ' identifiers, brands and machines; each one's returned text is logged.
        EventLog1.WriteEntry("- Chargement : paramètres " & RecupListeParametres() & ", identifiants " & RecupListeID() & ", marques " & ChargementListeMarque() & ", machines " & RecupListeMachine())
        Try
            ' Any other value of MonType is tested through the FTP connection.
            If MonType = "SFTP" Then
                Dim Serveur = MaConnectionSFTP.Connection()
                EventLog1.WriteEntry("- Connexion au serveur SFTP " & MonHost & " : " & If(Serveur.State = Dart.Ssh.ConnectionState.Connected, "OK", "NG"))
                Serveur.Close()
            Else
                Dim Serveur = MaConnectionFTP.Connexion()
                EventLog1.WriteEntry("- Connexion au serveur " & MonType & " " & MonHost & " : " & If(Serveur.Connected, "OK", "NG"))
                Serveur.Close()
            End If
        Catch ex As Exception
            EventLog1.WriteEntry("- Connexion au serveur [" & ex.Message & "]")
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        EnregistrerListeMachines()
        EnregistrerListeParametres()
    End Sub

End Class
