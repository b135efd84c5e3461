' Downloads update files from the SFTP server into local application data folders, on a worker
' thread started with a mode argument. threadRecupNewMibSFTP first requires a local ID file, takes
' an open connection from MaConnectionSFTP, then lists five remote folders to choose one file name
' per folder. Each chosen file is downloaded only when no local file of that name exists, and the
' folder's other xml files are cleared first. The ID file goes through Crypto before parameters
' are refreshed on the UI thread, and the two client change files are removed from the server and
' passed to their own threads. When the method reaches its end, it starts
' ThreadRecupDonneesMachines with the same mode, so the next stage runs even after a logged
' download error.
Imports System.Diagnostics.Process
Imports System.IO
Imports System.Threading
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.DotNetBar.SuperGrid
Imports Dart.Ssh
Imports DevComponents.DotNetBar.Metro
Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm
#Region "Threads"
    ''' <summary>
    ''' Takes an Object so it can be a parameterized thread start target; the value "manuel" turns
    ''' on status messages and cursor updates through Invoke, and any other value runs without UI
    ''' feedback.
    ''' </summary>
    Private Sub threadRecupNewMibSFTP(ByVal methode As Object)
        ' Set True by any failed stage; later stages test it and skip their work, and it decides
        ' whether the final manual status reads OK or NG.
        Dim erreurDL As Boolean = False
        Dim methodman As String = methode
        Dim SSHConnect As New Sftp
        Using SSHConnect
            Try
                ' Each name keeps the literal "NULL" until a matching remote file is found, and
                ' every later test compares against that string rather than Nothing.
                Dim FileNameMib As String = "NULL"
                Dim FileNameId As String = "NULL"
                Dim FileNameMac As String = "NULL"
                Dim FileChangeCli As String = "NULL"
                Dim FileChangeCliDistance As String = "NULL"
                ' #Connexion au client SFTP
                Try
                    ' Without a local ID file, no connection is attempted and the method leaves
                    ' before logging anything or starting the next stage.
                    If File.Exists(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)) = True Then
                        ' # si le fichier ID est présent 
                        SSHConnect = MaConnectionSFTP.Connection
                    Else
                        erreurDL = True
                        ' execution is cleared on each failure path here, alongside erreurDL.
                        execution = False
                        If methodman = "manuel" Then
                            Invoke(New DelegateCursor(AddressOf InvokeCursor))
                        End If
                        Exit Sub
                    End If
                    ' The shared connection may come back unopened; its state name is written into
                    ' the log to show why.
                    If Not SSHConnect.State = ConnectionState.Open Then
                        erreurDL = True
                        execution = False
                        If methodman = "manuel" Then
                            AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                            Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                            Invoke(New DelegateCursor(AddressOf InvokeCursor))
                        End If
                        erreur("- Erreur x006 impossible de se connecter au serveur SFTP [" & SSHConnect.State.ToString & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                        SSHConnect.Close()
                        Exit Sub
                    End If
                Catch
                    ' An exception while connecting does not return: erreurDL makes the listing
                    ' and download blocks skip, and the method still reaches the NG status and
                    ' starts the next stage.
                    erreurDL = True
                    execution = False
                    erreur("- Erreur x01011 impossible de ce connecter au serveur SFTP " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                End Try
                'recuperation des nom de chaque fichier 
                Try
                    If erreurDL = False Then
                        ' In ID, a name starting with the client code and "_" wins and stops the
                        ' scan; otherwise the last ConfStdPc name listed is kept as a fallback.
                        ' Example: with code A12 and files ConfStdPc.xml then A12_3.xml, the
                        ' fallback is set first and then replaced by A12_3.xml.
                        For Each item As ListEntry In SSHConnect.List("ID")
                            If item.Attributes.IsRegularFile = True Then
                                ' Contains, not EndsWith, so any name with ".xml" anywhere
                                ' qualifies.
                                If item.FileName.Contains(".xml") = True Then
                                    If item.FileName.StartsWith(ParamCodeCli & "_") = True Then
                                        FileNameId = item.FileName
                                        Exit For
                                    Else
                                        If item.FileName.StartsWith("ConfStdPc") = True Then
                                            FileNameId = item.FileName
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' No preference in MIBV5: each xml entry overwrites the previous one, so
                        ' the last one listed is chosen.
                        For Each item As ListEntry In SSHConnect.List("MIBV5")
                            If item.Attributes.IsRegularFile = True Then
                                If item.FileName.Contains(".xml") = True Then
                                    FileNameMib = item.FileName
                                End If
                            End If
                        Next
                        ' An exact ConfigMac_<code>.xml ends the scan; otherwise the last name
                        ' containing ConfigMacStd is kept.
                        For Each item As ListEntry In SSHConnect.List("MARQUES")
                            If item.Attributes.IsRegularFile = True Then
                                If item.FileName.Contains(".xml") = True Then
                                    If item.FileName = "ConfigMac_" & ParamCodeCli & ".xml" Then
                                        FileNameMac = item.FileName
                                        Exit For
                                    Else
                                        If item.FileName.Contains("ConfigMacStd") Then
                                            FileNameMac = item.FileName
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The manual MIB request file must be named exactly the CodeCli text plus
                        ' ".xml"; its absence is not an error.
                        For Each item As ListEntry In SSHConnect.List("MIB_RECUP_MANUEL")
                            If item.Attributes.IsRegularFile = True Then
                                If item.FileName = CodeCli.Text & ".xml" Then
                                    FileChangeCli = item.FileName
                                    Exit For
                                End If
                            End If
                        Next
                        ' Same exact-name match as above, in the MODIFICATION folder.
                        For Each item As ListEntry In SSHConnect.List("MODIFICATION")
                            If item.Attributes.IsRegularFile = True Then
                                If item.FileName = CodeCli.Text & ".xml" Then
                                    FileChangeCliDistance = item.FileName
                                    Exit For
                                End If
                            End If
                        Next
                        ' Only the ID, MIB and MAC files are required; the two client change files
                        ' stay optional.
                        If FileNameMib = "NULL" Or FileNameId = "NULL" Or FileNameMac = "NULL" Then
                            erreurDL = True
                            execution = False
                            If methodman = "manuel" Then
                                AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                                Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                                Invoke(New DelegateCursor(AddressOf InvokeCursor))
                            End If
                            erreur("- Erreur x007 impossible de trouver le fichier ID ou MIB ou MAC sur le serveur SFTP" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                            SSHConnect.Close()
                            Exit Sub
                        End If
                    End If
                Catch
                    ' Listing failures also fall through to the end with erreurDL set, so nothing
                    ' is downloaded.
                    erreurDL = True
                    execution = False
                    erreur("- Erreur x01012 impossible de vérifier l'éxistance des divers fichiers sur le SFTP " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                End Try
                Try
                    ' Removes a local file literally named NULL from the ID folder before
                    ' downloads begin.
                    If File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\NULL") = True Then
                        File.Delete(CheminAppData & "\ZalbeTra\Geneva\ID\NULL")
                    End If
                    If erreurDL = False Then
                        ' #telechargement des divers fichier
                        ' # ID
                        If FileNameId <> "NULL" Then
                            ' A new name on the server triggers a refresh: the folder's xml files
                            ' are deleted, then the new file is fetched, so one version stays.
                            ' Example: local ID_4.xml with server ID_5.xml leads to deleting
                            ' ID_4.xml and getting ID_5.xml.
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\" & FileNameId) Then
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\ID\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next

                                SSHConnect.Get("ID/" & FileNameId, CheminAppData & "\ZalbeTra\Geneva\ID\" & FileNameId)
                                ''' vérification du crypto 
                                If File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\" & FileNameId) = True Then
                                    ' Encrypt receives the bare file name while Decrypt below
                                    ' receives the full path; "NG" marks failure. Only in manual
                                    ' mode does this failure stop the method; otherwise decryption
                                    ' is still attempted.
                                    If Crypto.Encrypt(FileNameId, CodeCli.Text) = "NG" Then
                                        erreur("- Erreur x008 impossible de crypter le nouveau fichier ID " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                                        execution = False
                                        If methodman = "manuel" Then
                                            AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                                            Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                                            Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                            SSHConnect.Close()
                                            Exit Sub
                                        End If
                                    End If

                                    ' A result of "OK" leads to InvokeModifParam on the UI thread
                                    ' so parameters are reloaded from the new file.
                                    If Crypto.Decrypt(CheminAppData & "\ZalbeTra\Geneva\ID\" & FileNameId, CodeCli.Text) = "OK" Then
                                        Invoke(New DelegateModifParam(AddressOf InvokeModifParam))
                                    Else
                                        ' On decrypt failure in the non-manual mode, the method
                                        ' carries on to the MIB and other downloads.
                                        erreur("- Erreur x008165 impossible de décrypter le nouveau fichier ID " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                                        If methodman = "manuel" Then
                                            AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                                            Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                                            Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                            SSHConnect.Close()
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    ' If the get produced no local file, the method closes and
                                    ' leaves in both modes, without starting the next stage.
                                    erreur("- Erreur x009 impossible de trouver le nouveau fichier ID " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                                    execution = False
                                    If methodman = "manuel" Then
                                        Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                    End If
                                    SSHConnect.Close()
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' #mib
                        If FileNameMib <> "NULL" Then
                            ' The MIB folder is refreshed the same way as the ID folder, keyed on
                            ' the remote name.
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & FileNameMib) Then
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MIBV5\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next
                                SSHConnect.Get("MIBV5/" & FileNameMib, CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & FileNameMib)
                                ' The displayed MIB version is the name up to its first dot.
                                ' Example: MIBV5_12.xml gives MIBV5_12.
                                Invoke(New DelegateModifVersionMib(AddressOf InvokeModifVersionMib), FileNameMib.Split("."c).GetValue(0).ToString)
                            End If
                        End If
                        ' # mac 
                        If Not FileNameMac = "NULL" Then
                            ' The MARQUES folder is refreshed the same way, with no version
                            ' update.
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & FileNameMac) Then
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next
                                SSHConnect.Get("MARQUES/" & FileNameMac, CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & FileNameMac)
                            End If
                        End If
                        ' # client
                        If FileChangeCli <> "NULL" Then
                            ' When the file is new locally, it is fetched, deleted on the server,
                            ' and passed by local path to ThreadEnvoiListMIBManuel on a new
                            ' thread. When a same-named file is already local, the folder's xml
                            ' files are only deleted and no thread starts.
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\temp2\" & FileChangeCli) Then
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp2\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next
                                SSHConnect.Get("MIB_RECUP_MANUEL/" & FileChangeCli, CheminAppData & "\ZalbeTra\Geneva\temp2\" & FileChangeCli)
                                ' Removing the remote copy after download means the request is not
                                ' fetched again on the next run.
                                SSHConnect.Remove("MIB_RECUP_MANUEL/" & FileChangeCli)
                                Dim ThreadEnvoiMIBManuel As New Thread(AddressOf ThreadEnvoiListMIBManuel)
                                ThreadEnvoiMIBManuel.Start(CheminAppData & "\ZalbeTra\Geneva\temp2\" & FileChangeCli)
                            Else
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp2\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next
                            End If
                        End If
                        ' # client Distance
                        If FileChangeCliDistance <> "NULL" Then
                            ' Same handling as temp2, for the MODIFICATION file, handed to
                            ' ThreadModifNomCliDistance.
                            If Not File.Exists(CheminAppData & "\ZalbeTra\Geneva\temp3\" & FileChangeCliDistance) Then
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp3\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next
                                SSHConnect.Get("MODIFICATION/" & FileChangeCliDistance, CheminAppData & "\ZalbeTra\Geneva\temp3\" & FileChangeCliDistance)
                                ' The remote copy is removed after its download.
                                SSHConnect.Remove("MODIFICATION/" & FileChangeCliDistance)
                                Dim ThreadModif As New Thread(AddressOf ThreadModifNomCliDistance)
                                ThreadModif.Start(CheminAppData & "\ZalbeTra\Geneva\temp3\" & FileChangeCliDistance)
                            Else
                                For Each fichier As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp3\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    File.Delete(fichier)
                                Next
                            End If
                        End If
                        ' Closed only after all downloads; the error paths above close it
                        ' themselves before leaving.
                        SSHConnect.Close()
                    End If

                Catch ex As Exception
                    ' A download error keeps the files fetched before it; erreurDL only changes
                    ' the reported status.
                    erreurDL = True
                    execution = False
                    erreur("- Erreur x01013 impossible de télécharger les divers fichiers du serveur SFTP [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                    SSHConnect.Close()
                End Try
                ' The status text is built here, after both success and caught errors, so the user
                ' sees one final result for this stage.
                If methodman = "manuel" Then
                    If erreurDL = False Then
                        AfficheErreur = "1/3 - Téléchargement des mises à jour: OK"
                    Else
                        AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                    End If
                    Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                End If
                ' The next stage starts whatever erreurDL holds and inherits the mode; the thread
                ' name makes it identifiable while debugging.
                Dim ThreadRecupDonneesMachine As New Thread(AddressOf ThreadRecupDonneesMachines) With {.Name = "ThreadRecupDonneesMachines"}
                ThreadRecupDonneesMachine.Start(methodman)
            Catch ex As Exception
                ' An exception reaching this outer handler ends the method without starting
                ' ThreadRecupDonneesMachines.
                execution = False
                If methodman = "manuel" Then
                    AfficheErreur = "1/3 - Téléchargement des mises à jour: NG"
                    Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                    Invoke(New DelegateCursor(AddressOf InvokeCursor))
                End If
                erreur("- Erreur x010 impossible de télécharger la dernière version du fichier MIB sur le serveur SFTP [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & System.Environment.NewLine)
                ' Close is called here; the Using block then disposes the object held in
                ' SSHConnect on leaving.
                SSHConnect.Close()
            End Try
        End Using
    End Sub
#End Region
End Class
