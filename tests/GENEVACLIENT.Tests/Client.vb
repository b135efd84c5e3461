' Starts the client as its Sub Main does, on a thread of its own whose message loop runs the
' forms, after preparing its files; the tests reach the forms on that thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Client
    Implements IDisposable

    Public Shared ReadOnly Commun As String = Application.CommonAppDataPath
    Public Shared ReadOnly Geneva As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZalbeTra", "Geneva")
    Public Shared ReadOnly Serveur As String = "/run/geneva-servers/ftproot"
    Public Const Code As String = "CLI42"

    Public Fenetre As config
    Private ReadOnly Fil As Thread

    ''' <summary>Settings on loopback, then Preparer's files, then the start.</summary>
    Public Sub New(Optional Preparer As Action = Nothing, Optional TypeFTP As String = "FTP")
        For Each Dossier In {Commun, Path.GetDirectoryName(Geneva)}
            If Directory.Exists(Dossier) Then Directory.Delete(Dossier, True)
        Next
        For Each Dossier In {"Param", "Machines", "Proxy"}
            Directory.CreateDirectory(Path.Combine(Commun, Dossier))
        Next
        For Each Dossier In {"ID", "log", "logModelsManquant", "MARQUES", "MibGet", "MIBV5", "temp", "temp2", "temp3", "tempMIB", "save"}
            Directory.CreateDirectory(Path.Combine(Geneva, Dossier))
        Next
        EcrireParametres(New Parametres("False", "PARIS", DateTime.Now.Month.ToString, "False", Code, "127.0.0.2", "127.0.0.5", "a@b.fr", "0", "0", "1", TypeFTP, "0"))
        If Preparer IsNot Nothing Then Preparer()
        mdp = New PasswordForm
        Fil = New Thread(AddressOf Program.Main)
        Fil.SetApartmentState(ApartmentState.STA)
        Fil.Start()
        Attendre(Function()
                     Try
                         Return Application.OpenForms.OfType(Of config).Any(Function(F) F.IsHandleCreated)
                     Catch ex As InvalidOperationException ' a form opening meanwhile on the forms' thread
                         Return False
                     End Try
                 End Function)
        Fenetre = Application.OpenForms.OfType(Of config).First
    End Sub

    Public Shared Sub EcrireParametres(P As Parametres)
        Ecrire(Path.Combine(Commun, "Param", "Parametres.xml"), New List(Of Parametres) From {P})
    End Sub

    Public Shared Sub Ecrire(Of T)(Fichier As String, Liste As List(Of T))
        Using Flux = File.Create(Fichier)
            Dim Serialiseur As New XmlSerializer(GetType(List(Of T)))
            Serialiseur.Serialize(Flux, Liste)
        End Using
    End Sub

    Public Shared Function Lire(Of T)(Fichier As String) As List(Of T)
        Using Flux = File.OpenRead(Fichier)
            Return CType(New XmlSerializer(GetType(List(Of T))).Deserialize(Flux), List(Of T))
        End Using
    End Function

    ''' <summary>Runs Action on the forms' thread, as their own events do.</summary>
    Public Sub Sur(Action As Action)
        Fenetre.Invoke(Action)
    End Sub

    Public Function Sur(Of T)(Valeur As Func(Of T)) As T
        Return CType(Fenetre.Invoke(Valeur), T)
    End Function

    ''' <summary>Waits until Condition holds, while the forms' thread goes on with its messages.</summary>
    Public Shared Sub Attendre(Condition As Func(Of Boolean), Optional Secondes As Integer = 30)
        Dim Fin = DateTime.Now.AddSeconds(Secondes)
        While Not Condition()
            Assert.True(DateTime.Now < Fin, "délai dépassé")
            Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Sur(Sub()
                    Fenetre.Notification1.Visible = False
                    Application.ExitThread()
                End Sub)
        Catch ex As ObjectDisposedException
        End Try
        Fil.Join(10000)
    End Sub

End Class
