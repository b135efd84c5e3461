' Startup form that prepares the application's folders and settings files, then hands control to
' the config form. On load it stops a second instance, creates the per-user and shared data
' folders, and seeds the shared parameter and machine files. It then hides itself and shows config
' minimized. Typing the expected text in MotDePasse brings config back to normal size, and closing
' this form while it is at normal size only hides it.
Imports System.IO

Public Class PasswordForm
    Private Sub PasswordForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            CheminAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            ' GetProcessesByName includes this process, so with one instance the array has one
            ' entry and UBound is 0; a second copy gives UBound 1 and ends at once.
            If UBound(System.Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then End
            ' Only the ID folder is tested, so if ID exists but a sibling folder was deleted, that
            ' sibling is not recreated here.
            If Directory.Exists(CheminAppData & "\ZalbeTra\Geneva\ID") = False Then
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\ID")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\log")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\logModelsManquant")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\MARQUES")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\MibGet")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\MIBV5")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\temp")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\temp2")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\temp3")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\tempMIB")
                System.IO.Directory.CreateDirectory(CheminAppData & "\ZalbeTra\Geneva\save")
            End If
            ' Likewise, Param alone decides whether Machines and Proxy are also created.
            If Directory.Exists(Application.CommonAppDataPath & "\" & "Param") = False Then
                Directory.CreateDirectory(Application.CommonAppDataPath & "\" & "Machines")
                Directory.CreateDirectory(Application.CommonAppDataPath & "\" & "Param")
                Directory.CreateDirectory(Application.CommonAppDataPath & "\" & "Proxy")
            End If
            ' An existing file under the older per-user GENEVA-client path is copied over first;
            ' only when none exists is a default list with one Parametres entry serialized.
            If System.IO.File.Exists(Application.CommonAppDataPath & "\Param\Parametres.xml") = False Then
                If System.IO.File.Exists(CheminAppData & "\ZalbeTra\GENEVA-client\1.0.0.0\Param\Parametres.xml") Then
                    System.IO.File.Copy(CheminAppData & "\ZalbeTra\GENEVA-client\1.0.0.0\Param\Parametres.xml", Application.CommonAppDataPath & "\Param\Parametres.xml")
                Else
                    Dim serializer As System.Xml.Serialization.XmlSerializer
                    Dim stream As System.IO.FileStream
                    Dim ListeParametres As New List(Of Parametres)

                    ListeParametres.Add(New Parametres("False", "", "0", "True", "", "", "", "", "0", "1", "1", "SFTP", "0"))
                    stream = System.IO.File.Create(Application.CommonAppDataPath & "\Param\" & "Parametres.xml")
                    serializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Parametres)))
                    serializer.Serialize(stream, ListeParametres)
                    stream.Close()
                End If
            End If
            ' Unlike the parameters file, no default machine list is written when neither copy
            ' exists.
            If System.IO.File.Exists(Application.CommonAppDataPath & "\Machines\ListeMachines.xml") = False Then
                If System.IO.File.Exists(CheminAppData & "\ZalbeTra\GENEVA-client\1.0.0.0\Machines\ListeMachines.xml") Then
                    System.IO.File.Copy(CheminAppData & "\ZalbeTra\GENEVA-client\1.0.0.0\Machines\ListeMachines.xml", Application.CommonAppDataPath & "\Machines\ListeMachines.xml")
                End If
            End If

            Me.PictureBox1.Image = vtfe005.DrawForm1.BitMap02(54)

            Me.RichTextBox1.Text = vtfe005.DrawForm1.BitMap03(54)

            ' The form hides itself and config starts minimized until the expected text is typed.
            Me.Hide()
            config.WindowState = FormWindowState.Minimized
            config.Show()

        Catch
            ' Any failure in the steps above skips the rest, including showing config, and only
            ' logs this timestamped message.
            erreur("- Erreur x999 impossible de créer le fichier ID ou config " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    Private Sub MotDePasse_TextChanged(sender As Object, e As EventArgs) Handles MotDePasse.TextChanged
        ' Checked on every keystroke, so the match triggers as soon as the last character is
        ' typed, with no button press.
        If MotDePasse.Text = "12345678" Then
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()
            ' Clearing the box re-raises TextChanged, but the empty text does not match, so
            ' nothing repeats.
            MotDePasse.Text = ""
            config.Show()
            config.WindowState = FormWindowState.Normal
            config.ShowInTaskbar = False

        End If
    End Sub

    Private Sub PasswordForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A close while the form is minimized is not cancelled and goes ahead.
        If Me.WindowState = FormWindowState.Normal Then

            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            Me.Hide()

        End If
    End Sub


End Class
