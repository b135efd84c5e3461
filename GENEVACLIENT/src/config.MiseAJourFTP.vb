' Downloads the client's configuration and reference files from an FTP server on a worker thread
' and applies them to the form. threadRecupNewMibFTP connects through MaConnectionFTP and lists
' five remote folders. It picks one file name per folder and downloads only files whose name is
' not already present locally, clearing the older .xml files of that folder first. The ID file
' goes through Crypto before InvokeModifParam refreshes the server boxes, and a new MIB file
' updates the version label through InvokeModifVersionMib. UI changes go through Me.Invoke, and
' unless the run exits early it ends by starting ThreadRecupDonneesMachines with the same mode.
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar
Imports System.IO
Imports Limilabs.FTP
Imports Limilabs.FTP.Client
Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm


    ''' <summary>
    ''' Each type reads column 0 of its own table (TabFTP, TabSSL, TabTLS, TabSFTP), in which rows
    ''' 0–4 are host, port, login, password and type. The combo indices 0–3 must keep this order. Any
    ''' other ParamTypeFTP leaves the Mon* values as they were, and the boxes below show them.
    ''' </summary>
    Public Sub InvokeModifParam()
        ' The string comparisons are case-sensitive, so a value such as "ftp" matches no branch
        ' and falls through to the box update with the previous Mon* values.
        If ParamTypeFTP = "FTP" Then
            FTPSecurite.SelectedIndex = 0
            MonHost = TabFTP(0, 0)
            MonPort = TabFTP(1, 0)
            MonLogin = TabFTP(2, 0)
            MonPassWord = TabFTP(3, 0)
            MonType = TabFTP(4, 0)
        ElseIf ParamTypeFTP = "SSL" Then
            FTPSecurite.SelectedIndex = 1
            MonHost = TabSSL(0, 0)
            MonPort = TabSSL(1, 0)
            MonLogin = TabSSL(2, 0)
            MonPassWord = TabSSL(3, 0)
            MonType = TabSSL(4, 0)
        ElseIf ParamTypeFTP = "TLS" Then
            FTPSecurite.SelectedIndex = 2
            MonHost = TabTLS(0, 0)
            MonPort = TabTLS(1, 0)
            MonLogin = TabTLS(2, 0)
            MonPassWord = TabTLS(3, 0)
            MonType = TabTLS(4, 0)
        ElseIf ParamTypeFTP = "SFTP" Then
            FTPSecurite.SelectedIndex = 3
            MonHost = TabSFTP(0, 0)
            MonPort = TabSFTP(1, 0)
            MonLogin = TabSFTP(2, 0)
            MonPassWord = TabSFTP(3, 0)
            MonType = TabSFTP(4, 0)
        End If


        ' MonType is loaded above but is not shown in any box here; only host, port, login and
        ' password reach the form.
        IpServ.Text = MonHost
        PortServ.Text = MonPort
        LoginServ.Text = MonLogin
        MdpServ.Text = MonPassWord

    End Sub

    Public Function TestNewID()
        Return ""
    End Function

    ''' <summary>
    ''' Called through DelegateModifVersionMib with the MIB file name cut at its first dot, so a
    ''' download of "5120.xml" shows "Version de la base de recherche: 5120".
    ''' </summary>
    Public Sub InvokeModifVersionMib(ByVal VersionX As String)
        VersionMIB.Text = "Version de la base de recherche: " & VersionX
    End Sub
    ''' <summary>
    ''' methode arrives untyped so it can be passed to Thread.Start; only the exact value "manuel"
    ''' turns on the user-facing messages and cursor restore, and any other value runs silently. UI
    ''' work goes through Me.Invoke because this runs off the UI thread.
    ''' </summary>
    Private Sub threadRecupNewMibFTP(ByVal methode)

        '"auto" = Automatique
        '"manuel" = Manuel
        Dim ErrDownFile As Boolean = False
        Dim methodman As String
        methodman = methode
        Dim ftpClient As New Ftp
        Using (ftpClient)
            Try
                ' "NULL" marks a folder where no matching remote file was found; every later step
                ' compares against this literal rather than Nothing.
                Dim MIBFile As String = "NULL"
                Dim IDFile As String = "NULL"
                Dim MARQUESFile As String = "NULL"
                Dim MIBMANUELFile As String = "NULL"
                Dim MODIFFile As String = "NULL"


                Try

                    ' Connects only when SearchFileName yields an existing file in the local ID
                    ' folder. Otherwise the method returns without logging and without starting
                    ' the follow-up thread, and in manual mode it only restores the cursor.
                    If File.Exists(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)) Then
                        ftpClient = MaConnectionFTP.Connexion
                    Else
                        ErrDownFile = True
                        ' execution is cleared on each failure path below.
                        execution = False
                        If methodman = "manuel" Then
                            Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                        End If
                        Exit Sub
                    End If

                    ' A connection object that is not connected is treated like a failed login:
                    ' error x006 is logged, and the method returns before the follow-up thread is
                    ' started.
                    If ftpClient.Connected = False Then
                        ErrDownFile = True
                        execution = False
                        ftpClient.Close()
                        If methodman = "manuel" Then
                            AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                            Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                            Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                        End If
                        erreur("- Erreur x006 impossible de se connecter au serveur FTP " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                        Exit Sub
                    End If

                Catch ConnectException As Exception
                    ErrDownFile = True
                    execution = False
                    erreur("- Erreur x01011 impossible de ce connecter au serveur FTP " & "[" & ConnectException.Message & "]" & " " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                End Try


                Try
                    If ErrDownFile = False Then
                        Dim listItemsID As List(Of FtpItem)
                        listItemsID = ftpClient.GetList("/ID/")
                        For Each item In listItemsID
                            ' A .xml name containing the client code wins at once. Otherwise the
                            ' last .xml name starting with "ConfStdPc" is kept as a fallback. For
                            ' example, with code C42 and the listing ConfStdPc_1.xml, C42_a.xml,
                            ' the result is C42_a.xml. If CodeCli.Text is empty,
                            ' String.Contains("") is true and the first .xml is taken.
                            If item.Name.Contains(".xml") Then
                                If item.Name.Contains(CodeCli.Text) Then
                                    IDFile = item.Name
                                    Exit For
                                Else
                                    If item.Name.StartsWith("ConfStdPc") Then
                                        IDFile = item.Name
                                    End If
                                End If
                            End If
                        Next

                        Dim listItemsMIB As List(Of FtpItem)
                        listItemsMIB = ftpClient.GetList("/MIBV5/")
                        ' No client filtering here: the last .xml entry in the listing order
                        ' becomes MIBFile.
                        For Each item In listItemsMIB
                            If item.Name.Contains(".xml") Then
                                MIBFile = item.Name
                            End If
                        Next

                        Dim listItemsMARQUES As List(Of FtpItem)
                        listItemsMARQUES = ftpClient.GetList("/MARQUES/")
                        For Each item In listItemsMARQUES
                            If item.Name.Contains(".xml") Then
                                If item.Name.Contains(CodeCli.Text) Then
                                    MARQUESFile = item.Name
                                    Exit For
                                Else
                                    ' Same rule as the ID folder, but the fallback only needs
                                    ' "ConfigMacStd" somewhere in the name rather than at the
                                    ' start.
                                    If item.Name.Contains("ConfigMacStd") Then
                                        MARQUESFile = item.Name
                                    End If
                                End If

                            End If
                        Next


                        Dim listItemsMibManuel As List(Of FtpItem)
                        listItemsMibManuel = ftpClient.GetList("/MIB_RECUP_MANUEL/")
                        For Each item In listItemsMibManuel
                            ' The manual MIB and modification folders need an exact name of client
                            ' code plus ".xml"; partial matches are ignored.
                            If item.Name = CodeCli.Text & ".xml" Then
                                MIBMANUELFile = item.Name
                                Exit For
                            End If
                        Next


                        Dim listItemsModif As List(Of FtpItem)
                        listItemsModif = ftpClient.GetList("/MODIFICATION/")
                        For Each item In listItemsModif
                            If item.Name = CodeCli.Text & ".xml" Then
                                MODIFFile = item.Name
                                Exit For
                            End If
                        Next
                        ' Only the ID, MIB and MARQUES files are required. A missing manual MIB or
                        ' modification file is normal and simply skips those steps.
                        If MIBFile = "NULL" Or IDFile = "NULL" Or MARQUESFile = "NULL" Then
                            ErrDownFile = True
                            execution = False
                            If methodman = "manuel" Then
                                AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                                Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                                Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                            End If
                            erreur("- Erreur x007 impossible de trouver le fichier ID ou MIB ou MAC" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                            ftpClient.Close()
                        End If
                    End If
                Catch ListFileException As Exception
                    ErrDownFile = True
                    execution = False
                    erreur("- Erreur x01012 impossible de vérifier l'éxistance des divers fichiers sur le FTP " & "[" & ListFileException.Message & "]" & " " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                End Try

                Try
                    ' A leftover local file literally named NULL in the ID folder is removed
                    ' before any download, whatever the outcome of the listing.
                    If File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\NULL") = True Then
                        File.Delete(CheminAppData & "\ZalbeTra\Geneva\ID\NULL")
                    End If
                    If ErrDownFile = False Then


                        If IDFile <> "NULL" Then
                            ' The file name acts as the version marker. When a file of the same
                            ' name already exists locally, nothing is downloaded. Otherwise every
                            ' .xml in the ID folder is deleted first, so only the new one remains.
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\" & IDFile) Then
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\ID\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next
                                ftpClient.Download("/ID/" & IDFile, CheminAppData & "\ZalbeTra\Geneva\ID\" & IDFile)
                                If File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\" & IDFile) Then
                                    ' Encrypt receives only the file name, while Decrypt receives
                                    ' the full path. Only the "NG" and "OK" strings are checked.
                                    ' In automatic mode an encrypt failure is logged and the
                                    ' decrypt step still runs.
                                    If Crypto.Encrypt(IDFile, CodeCli.Text) = "NG" Then
                                        erreur("- Erreur x008 impossible de crypter le nouveau fichier ID " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                        execution = False
                                        If methodman = "manuel" Then
                                            AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                                            Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                                            Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                            ftpClient.Close()
                                            Exit Sub
                                        End If
                                    End If
                                    If Crypto.Decrypt(CheminAppData & "\ZalbeTra\Geneva\ID\" & IDFile, CodeCli.Text) = "OK" Then
                                        ' Runs on the UI thread after a successful decrypt, so the
                                        ' server boxes reflect the values held when the call is
                                        ' made.
                                        Me.Invoke(New DelegateModifParam(AddressOf InvokeModifParam))
                                    Else
                                        erreur("- Erreur x00811 impossible de décrypter le nouveau fichier ID " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                        If methodman = "manuel" Then
                                            AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                                            Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                                            Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                            ftpClient.Close()
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    ' The download returned without the file appearing locally.
                                    ' This path returns in both modes and skips the remaining
                                    ' files and the follow-up thread.
                                    erreur("- Erreur x009 impossible de trouver le nouveau fichier ID " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                    execution = False
                                    If methodman = "manuel" Then
                                        Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                    End If
                                    ftpClient.Close()
                                    Exit Sub
                                End If
                            End If
                        End If

                        If MIBFile <> "NULL" Then
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & MIBFile) Then
                                ' The MIB file is staged in tempMIB so the current MIBV5 file is
                                ' only deleted once a non-empty replacement has arrived.
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\tempMIB\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next

                                ftpClient.Download("/MIBV5/" & MIBFile, CheminAppData & "\ZalbeTra\Geneva\tempMIB\" & MIBFile)

                                Dim FileInfo As New System.IO.FileInfo(CheminAppData & "\ZalbeTra\Geneva\tempMIB\" & MIBFile)
                                ' An empty download is discarded and logged as x01013b. Only
                                ' manual mode turns this into an error result, while automatic
                                ' mode goes on to the other files.
                                If FileInfo.Length = 0 Then
                                    My.Computer.FileSystem.DeleteFile(CheminAppData & "\ZalbeTra\Geneva\tempMIB\" & MIBFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                                    erreur("- Erreur x01013b impossible de télécharger le fichier MIB (fichier vide) " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                    If methodman = "manuel" Then
                                        ErrDownFile = True
                                    End If
                                Else
                                    For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MIBV5\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                        File.Delete(foundfile)
                                    Next
                                    ' The old MIBV5 .xml files were removed just before, so the
                                    ' moved file is the only .xml left in that folder.
                                    My.Computer.FileSystem.MoveFile(CheminAppData & "\ZalbeTra\Geneva\tempMIB\" & MIBFile, CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & MIBFile)
                                    Me.Invoke(New DelegateModifVersionMib(AddressOf InvokeModifVersionMib), MIBFile.Split(".").GetValue(0).ToString)
                                End If
                            End If
                        End If

                        ' Unlike the MIB file, MARQUES is downloaded straight into its final
                        ' folder after clearing it, with no staging or size check.
                        If MARQUESFile <> "NULL" Then
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & MARQUESFile) Then
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next
                                ftpClient.Download("/MARQUES/" & MARQUESFile, CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & MARQUESFile)
                            End If
                        End If

                        ' The manual MIB file is deleted from the server right after download, so
                        ' the same request is fetched only once, and it is processed on its own
                        ' thread from the temp2 path. If a file of that name is already in temp2,
                        ' the temp2 .xml files are cleared instead, without downloading or
                        ' deleting anything remotely.
                        If MIBMANUELFile <> "NULL" Then
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\temp2\" & MIBMANUELFile) Then
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp2\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next
                                ftpClient.Download("/MIB_RECUP_MANUEL/" & MIBMANUELFile, CheminAppData & "\ZalbeTra\Geneva\temp2\" & MIBMANUELFile)
                                ftpClient.DeleteFile("/MIB_RECUP_MANUEL/" & MIBMANUELFile)
                                Dim ThreadEnvoiMIBManuel As New System.Threading.Thread(AddressOf ThreadEnvoiListMIBManuel)
                                ThreadEnvoiMIBManuel.Start(CheminAppData & "\ZalbeTra\Geneva\temp2\" & MIBMANUELFile)
                            Else
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp2\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next
                            End If
                        End If

                        ' Same one-shot pattern as the manual MIB file, using temp3 and handing
                        ' the local path to ThreadModifNomCliDistance.
                        If MODIFFile <> "NULL" Then
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\temp3\" & MODIFFile) Then
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp3\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next
                                ftpClient.Download("/MODIFICATION/" & MODIFFile, CheminAppData & "\ZalbeTra\Geneva\temp3\" & MODIFFile)
                                ftpClient.DeleteFile("/MODIFICATION/" & MODIFFile)
                                Dim ThreadModif As New System.Threading.Thread(AddressOf ThreadModifNomCliDistance)
                                ThreadModif.Start(CheminAppData & "\ZalbeTra\Geneva\temp3\" & MODIFFile)
                            Else
                                For Each foundfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp3\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(foundfile)
                                Next
                            End If
                        End If
                        ftpClient.Close()
                    End If

                Catch ex1 As Exception
                    ErrDownFile = True
                    execution = False
                    erreur("- Erreur x01013 impossible de télécharger les divers fichiers du serveur " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                    ftpClient.Close()
                End Try

                ' Reports a single overall OK or NG for step 1/3. The cursor is not restored here
                ' on success, which leaves that to the stage started next.
                If methodman = "manuel" Then
                    If ErrDownFile = False Then
                        AfficheErreur = "1/3 - Téléchargement des mises à jour: OK"
                    Else
                        AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                    End If
                    Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)

                End If

                ' The next stage receives the same mode string, so manual runs keep showing
                ' progress. The thread name only identifies it while debugging.
                Dim ThreadRecupDonneesMachine As New System.Threading.Thread(AddressOf ThreadRecupDonneesMachines)
                ThreadRecupDonneesMachine.Name = "ThreadRecupDonneesMachines"
                ThreadRecupDonneesMachine.Start(methodman)


            Catch ex As Exception
                execution = False
                If methodman = "manuel" Then
                    AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                    Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                    Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                End If
                erreur("- Erreur x010 impossible de télécharger la dernière version du fichier MIB " & "[" & ex.Message & "]" & " " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                ftpClient.Close()
            End Try
        End Using
    End Sub

End Class
