Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.VisualBasic.DateAndTime
Imports Limilabs.FTP
Imports Dart.Ssh.Collections
Imports Dart.Ssh
Imports Dart.Ssh.Sftp
Imports Dart.Ssh.Security
Imports SnmpSharpNet
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ServiceProcess
Imports System.Runtime.InteropServices
Imports System.Threading.Thread

Module ModuleService

    ' Module au bon fonctionnement du service.

    'Objet qui contient les éléments de la connection FTP et SFTP TYPE 0
    Public MonHost As String = Nothing
    Public MonPort As String = Nothing
    Public MonLogin As String = Nothing
    Public MonPassWord As String = Nothing
    Public MonType As String = Nothing

    'Variable qui contient les éléments du fichier "ID"
    Public ParamVilleCli As String = Nothing
    Public ParamCodeCli As String = Nothing

    'Variable qui contient les éléments du fichier "Marques"
    Public ParamIpDebut As String = Nothing
    Public ParamIpFin As String = Nothing
    Public ParamCleRegistreDem As String = Nothing
    Public ParamFirtsStart As String = Nothing
    Public ParamMois As String = Nothing
    Public ParamMailCli As String = Nothing
    Public ParamAutoScan As String = Nothing
    Public ParamCrypted As String = Nothing
    Public ParamVersionProg As String = Nothing
    Public ParamVersionMib As String = Nothing
    Public ParamAnonyme As String = Nothing
    Public ParamTypeFTP As String = Nothing

    Public DateModifParam As String = Nothing
    Public DateModifMachine As String = Nothing
    Public DateModifID As String = Nothing
    Public DateModifMarques As String = Nothing

    'TABLEAU A DOUBLE ENTREE DE CONTENANT LES MACHINES SCANNEES PAR LE PROGRAMME
    Public TABLEAU_MACHINES(,) As String   'Variable tableau pour enregistrer l'ensemble des machines scanner [0]=ip, [1]=mac, [2]=modele, [3]=localisation, [4]=communaute, [5]=methode, [6]=dernier contact ok, [7]=type snmp, [8]=marque

    'TABLEAU CONTENANT LES MARQUES GERE PAR LE PROGRAMME
    Public TABLEAU_MARQUES() As String   'Variable tableau pour enregistrer les marques utilisées

    ''' <summary>
    ''' Only column 0 is read in this module. Rows 0 to 4 hold host, port, login, password and type.
    ''' </summary>
    Public TabFTP(4, 1) As String 'Tableau qui contient les valeurs de la connexion FTP
    Public TabSSL(4, 1) As String 'Tableau qui contient les valeurs de la connexion SSL
    Public TabTLS(4, 1) As String 'Tableau qui contient les valeurs de la connexion TLS
    Public TabSFTP(4, 1) As String 'Tableau qui contient les valeurs de la connexion SFTP

    ''' <summary>
    ''' This holds three octets followed by a dot, not a full address.
    ''' </summary>
    Public IpLocale As String = Nothing 'Variable qui contient l'adresse IP de la machine ou on scanne
    Public ChiffreDebutPlageScan As Integer = Nothing 'Variable qui contient un chiffre entre 0 et 254 qui définie le debut de la plage IPv4 de la machine ou l'on souhaite scanner
    Public ChiffreFinPlageScan As Integer = Nothing 'Variable qui contient un chiffre entre 0 et 254 qui définie la fin de la plage IPv4 de la machine ou l'on souhaite scanner

    Dim IpPc As String = "###" 'Variable qui contient l'adresse IPv4 du serveur

    Public EventLog1 As System.Diagnostics.EventLog

    Public Declare Function SendARP Lib "iphlpapi.dll" (ByVal DestIP As Integer, ByVal SrcIP As Integer, ByVal pMacAddr As Byte(), ByRef PhyAddrLen As Integer) As Integer

    'cette fonction enregistre l'ensemble des parametres dans le fichier xml des preferences
    Public Sub EnregistrerListeParametres()
        Try
            Dim ListeParametres As New List(Of Parametres)

            ' The argument order must match the Parametres constructor, whose field order differs
            ' from the module variables. The single-entry list matches RecupListeParametres, which
            ' reads only the first entry.
            ListeParametres.Add(New Parametres(ParamCleRegistreDem, ParamVilleCli, ParamMois, ParamFirtsStart, ParamCodeCli, ParamIpDebut, ParamIpFin, ParamMailCli, ParamAutoScan, ParamCrypted, ParamVersionProg, ParamVersionMib, ParamAnonyme, ParamTypeFTP))

            Dim PrefStream As System.IO.FileStream = File.Create(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Param\Parametres.xml")

            Dim serializer As New XmlSerializer(GetType(List(Of Parametres)))
            serializer.Serialize(PrefStream, ListeParametres)
            PrefStream.Close()
        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur x950 enregistrement des paramètres [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
        End Try
    End Sub
    'signaler les erreur doann le programme (tous simplement permettre d'en garder par écris) 
    Public Sub erreur(code As String)
        Try
            ' Before each write, .txt files created in an earlier calendar year are deleted, so at
            ' each new year all of last year's logs go, December included. If the folder is
            ' missing, GetFiles throws and nothing is logged.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\log\", FileIO.SearchOption.SearchTopLevelOnly, "*.txt")

                If File.GetCreationTime(foundFile).Year < DateTime.Now.Year Then
                    File.Delete(foundFile)
                End If

            Next

            'Ecrire dans le fichier des erreurs
            File.AppendAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\log\LogFile" & DateTime.Now.ToString("M-yyyy") & ".txt", code)
        Catch ex As Exception

        End Try
    End Sub

    'signaler les models manquant dans les MIBS
    Public Sub LogModelManquant(code As String)
        Try
            ' The same yearly purge and monthly naming apply as in erreur, but in the
            ' logModelsManquant folder.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\logModelsManquant\", FileIO.SearchOption.SearchTopLevelOnly, "*.txt")

                If File.GetCreationTime(foundFile).Year < DateTime.Now.Year Then
                    File.Delete(foundFile)
                End If

            Next

            'Ecrire dans le fichier des erreurs
            File.AppendAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\logModelsManquant\LogFileModel" & DateTime.Now.ToString("M-yyyy") & ".txt", code)
        Catch ex As Exception

        End Try
    End Sub


#Region "FONCTIONS"
    'cette fonction enregistre dans le fichier xml la liste des machines
    Public Sub EnregistrerListeMachines()
        Try
            Dim ListeMachines As New List(Of Machines)
            Dim i As Integer = Nothing
            For i = 0 To TABLEAU_MACHINES.GetUpperBound(0)
                ' Rows without an IP are dropped, so empty slots in the table are not saved.
                If TABLEAU_MACHINES(i, 0) <> "" And TABLEAU_MACHINES(i, 0) <> Nothing Then
                    ListeMachines.Add(New Machines(TABLEAU_MACHINES(i, 0), TABLEAU_MACHINES(i, 1), TABLEAU_MACHINES(i, 2), TABLEAU_MACHINES(i, 3), TABLEAU_MACHINES(i, 4), TABLEAU_MACHINES(i, 5), TABLEAU_MACHINES(i, 6), TABLEAU_MACHINES(i, 7), TABLEAU_MACHINES(i, 8)))
                End If
            Next

            ' File.Create truncates the existing list before serialising the new one.
            Using machinesStream As System.IO.FileStream = File.Create(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Machines\ListeMachines.xml")

                Dim serializer As New XmlSerializer(GetType(List(Of Machines)))
                serializer.Serialize(machinesStream, ListeMachines)
            End Using
        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur x951 enregistrement de la liste des machines [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine & ex.Message)
        End Try
    End Sub
    'cette fonction charge dans le logiciel la liste des machines
    Public Function RecupListeMachine()
        Try
            If File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Machines\ListeMachines.xml") Then
                Dim i = 0
                Dim ListeMachines As New List(Of Machines)
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(List(Of Machines)))
                Using accountsStream As New IO.StreamReader(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Machines\ListeMachines.xml", System.Text.Encoding.UTF8)
                    ListeMachines = CType(serializer.Deserialize(accountsStream), List(Of Machines))
                End Using
                'dimensioner le tableau
                ReDim TABLEAU_MACHINES(ListeMachines.Count - 1, 8)

                TABLEAU_MACHINES.Initialize()
                For Each pc As Machines In ListeMachines
                    ' The column order must match the layout described on TABLEAU_MACHINES and the
                    ' order used by EnregistrerListeMachines.
                    TABLEAU_MACHINES(i, 0) = pc.Ip
                    TABLEAU_MACHINES(i, 1) = pc.Mac
                    TABLEAU_MACHINES(i, 2) = pc.modele
                    TABLEAU_MACHINES(i, 3) = pc.Localisation
                    TABLEAU_MACHINES(i, 4) = pc.communaute
                    TABLEAU_MACHINES(i, 5) = pc.Methode
                    TABLEAU_MACHINES(i, 6) = pc.DernierContact
                    TABLEAU_MACHINES(i, 7) = pc.SnmpType
                    TABLEAU_MACHINES(i, 8) = pc.Marque
                    i += 1
                Next
                DateModifMachine = File.GetLastWriteTime(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Machines\ListeMachines.xml").ToString
                'LIRE FIN FICHIER XML
                Return "OK"
            Else
                EventLog1.WriteEntry("- Fichier contenant la liste des périphériques introuvable [" & System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Machines\ListeMachines.xml]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                Return "NG"
            End If

        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur x902 récupération de la liste des machines [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine & ex.Message)
            Return "NG"
        End Try
    End Function

    ''' <summary>
    ''' Decryption uses ParamCodeCli and the table choice uses ParamTypeFTP, so RecupListeParametres
    ''' must have run first.
    ''' </summary>
    Public Function RecupListeID()
        Dim NomFichier As String
        Try
            NomFichier = SearchFileName(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\ID\", True)
            If File.Exists(NomFichier) = True Then
                If Crypto.Decrypt(NomFichier, ParamCodeCli) = "OK" Then
                    'CONTROLE QUE LES PARAM NECESSAIRE SONT REMPLI

                    If ParamTypeFTP = "FTP" Then
                        ' Rows 0 to 4 of column 0 supply host, port, login, password and
                        ' connection type, in that order.
                        MonHost = TabFTP(0, 0)
                        MonPort = TabFTP(1, 0)
                        MonLogin = TabFTP(2, 0)
                        MonPassWord = TabFTP(3, 0)
                        MonType = TabFTP(4, 0)
                    ElseIf ParamTypeFTP = "SSL" Then
                        MonHost = TabSSL(0, 0)
                        MonPort = TabSSL(1, 0)
                        MonLogin = TabSSL(2, 0)
                        MonPassWord = TabSSL(3, 0)
                        MonType = TabSSL(4, 0)
                    ElseIf ParamTypeFTP = "TLS" Then
                        MonHost = TabTLS(0, 0)
                        MonPort = TabTLS(1, 0)
                        MonLogin = TabTLS(2, 0)
                        MonPassWord = TabTLS(3, 0)
                        MonType = TabTLS(4, 0)
                    ElseIf ParamTypeFTP = "SFTP" Then
                        MonHost = TabSFTP(0, 0)
                        MonPort = TabSFTP(1, 0)
                        MonLogin = TabSFTP(2, 0)
                        MonPassWord = TabSFTP(3, 0)
                        MonType = TabSFTP(4, 0)
                    End If

                    ' In VB a Nothing string compares equal to "", so a missing code, town or host
                    ' fails this check the same way as an empty one.
                    If ParamCodeCli <> "" And ParamVilleCli <> "" And MonHost <> "" Then
                        ' LIRE FIN FICHIER XML
                        DateModifID = File.GetLastWriteTime(NomFichier).ToString
                        Return "OK"
                    Else
                        EventLog1.WriteEntry("- x00258 Fichier contenant les paramètres de connexion introuvable [" & NomFichier & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        Return "NG"
                    End If

                Else
                    EventLog1.WriteEntry("- x00259 Problème de décryptage du fichier de connexion [" & NomFichier & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                    Return "NG"
                End If
            Else
                EventLog1.WriteEntry("- x00260 fichier de connexion introuvable [" & NomFichier & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                Return "NG"
            End If

        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur x903 récupération de la liste des identifiants de connexion [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
            Return "NG"
        End Try
    End Function

    Public Function RecupListeParametres()
        Try
            If File.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Param\Parametres.xml") Then
                Dim ListeParam As New List(Of Parametres)
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(List(Of Parametres)))
                Using accountsStream As New IO.StreamReader(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Param\Parametres.xml", System.Text.Encoding.UTF8)
                    ListeParam = CType(serializer.Deserialize(accountsStream), List(Of Parametres))
                End Using

                ' Only the first Parametres entry is used; any further entries in the file are
                ' ignored.
                For Each pc As Parametres In ListeParam
                    ParamVilleCli = pc.VilleCli
                    ParamCodeCli = pc.CodeCli
                    ParamIpDebut = pc.IpDebut
                    ParamIpFin = pc.IpFin
                    ParamCleRegistreDem = pc.CleRegistreDem
                    ParamFirtsStart = pc.FirtsStart
                    ParamMois = pc.Mois
                    ParamMailCli = pc.MailCli
                    ParamAutoScan = pc.AutoScan
                    ParamCrypted = pc.TransfertCrypted
                    ' The version is always set from this constant, whatever the file holds, so
                    ' the next save rewrites it.
                    ParamVersionProg = "12.6 (serveur, 64 bits)"
                    ParamVersionMib = pc.VersionMib
                    ' VERIF POUR SUPGRADE
                    If Not IsNothing(pc.ModeAnonyme) Then
                        ParamAnonyme = pc.ModeAnonyme
                    Else
                        ParamAnonyme = "1"
                    End If
                    If Not IsNothing(pc.TypeFTP) Then
                        ParamTypeFTP = pc.TypeFTP
                    Else
                        ParamTypeFTP = "SFTP"
                    End If
                    Exit For
                Next
                'LIRE FIN FICHIER XML

                '================================================================================================================
                'CALCUL DE L'IP
                '================================================================================================================

                If ParamIpDebut <> vbNullString Then
                    IpLocale = ParamIpDebut.Split(".").GetValue(0) & "." & ParamIpDebut.Split(".").GetValue(1) & "." & ParamIpDebut.Split(".").GetValue(2) & "."
                    ChiffreDebutPlageScan = ParamIpDebut.Split(".").GetValue(3)
                Else
                    ChiffreDebutPlageScan = 1
                End If

                If ParamIpFin <> vbNullString Then
                    ChiffreFinPlageScan = ParamIpFin.Split(".").GetValue(3)
                Else
                    ChiffreFinPlageScan = 254
                End If

                'IF DU AU et AU
                If ParamIpDebut = "" And ParamIpFin = "" Then
                    'RECUPERATION DE L'ADRESSE IP ET DU DERNIER CHIFFRE
                    For Each IPAddress In System.Net.Dns.GetHostEntry(Dns.GetHostName()).AddressList
                        ' A 4-byte address is IPv4. The fallback prefix set below survives only if
                        ' no IPv4 address is found, because the loop exits on the first one.
                        If IPAddress.GetAddressBytes().GetLength(0) = 4 And IPAddress.ToString.Contains(".") Then
                            IpPc = IPAddress.ToString
                            ' IpLocale keeps the first three octets plus a trailing dot, so the
                            ' scan appends the last number directly.
                            IpLocale = IPAddress.GetAddressBytes().GetValue(0) & "." & IPAddress.GetAddressBytes().GetValue(1) & "." & IPAddress.GetAddressBytes().GetValue(2) & "."
                            ChiffreDebutPlageScan = 1
                            ChiffreFinPlageScan = 254
                            Exit For
                        Else
                            IpLocale = "192.168.1."
                            ChiffreDebutPlageScan = 1
                            ChiffreFinPlageScan = 254
                        End If
                    Next IPAddress
                ElseIf ParamIpDebut = "" And ParamIpFin <> "" Then
                    IpLocale = ParamIpFin.Split(".").GetValue(0) & "." & ParamIpFin.Split(".").GetValue(1) & "." & ParamIpFin.Split(".").GetValue(2) & "."
                    ChiffreDebutPlageScan = 1
                    ChiffreFinPlageScan = ParamIpFin.Split(".").GetValue(3)
                ElseIf ParamIpDebut <> "" And ParamIpFin = "" Then
                    IpLocale = ParamIpDebut.Split(".").GetValue(0) & "." & ParamIpDebut.Split(".").GetValue(1) & "." & ParamIpDebut.Split(".").GetValue(2) & "."
                    ChiffreDebutPlageScan = ParamIpDebut.Split(".").GetValue(3)
                    ChiffreFinPlageScan = 254
                ElseIf ParamIpDebut <> "" And ParamIpFin <> "" Then
                    IpLocale = ParamIpDebut.Split(".").GetValue(0) & "." & ParamIpDebut.Split(".").GetValue(1) & "." & ParamIpDebut.Split(".").GetValue(2) & "."
                    ChiffreDebutPlageScan = ParamIpDebut.Split(".").GetValue(3)
                    ChiffreFinPlageScan = ParamIpFin.Split(".").GetValue(3)
                End If

                '================================================================================================================
                'FIN CALCUL DE L'IP
                '================================================================================================================

                DateModifParam = File.GetLastWriteTime(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Param\Parametres.xml").ToString
                Return "OK"
            Else
                EventLog1.WriteEntry("- Fichier contenant les paramètres introuvable [" & System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\Param\Parametres.xml] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                Return "NG"
            End If
        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur x901 récupération de la liste des paramètres [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine & ex.Message)
            Return "NG"
        End Try
    End Function

    'cette fonction charge en mémoire les marques utilisé pour le premier scan d'identification
    Public Function ChargementListeMarque()
        Dim NomFichier As String
        Dim Ligne As XmlNode
        Dim NoeudPrincipal As XmlNode
        Try
            NomFichier = SearchFileName(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\MARQUES\", True)
            Dim nCntr As Integer = Nothing
            Dim nCntrMarques As Integer = Nothing
            nCntr = 0
            nCntrMarques = 0


            ' When no brand file is found, the call still returns "OK" and TABLEAU_MARQUES keeps
            ' its previous contents.
            If File.Exists(NomFichier) Then

                Dim xDoc As New XmlDocument
                xDoc.Load(NomFichier)

                ' The array is sized before it is filled, so this first pass counts the entries.
                ' Both passes must use the same test, or the fill overruns or leaves empty slots.
                For Each NoeudPrincipal In xDoc.ChildNodes
                    For Each Ligne In NoeudPrincipal.ChildNodes
                        If Ligne.Name <> "#comment" Then
                            ' Every child element other than comments must carry an attribute, and
                            ' the first one is the enable flag. The match against "True" is
                            ' case-sensitive. A child without attributes throws and the call
                            ' returns "NG".
                            If Ligne.Attributes.Item(0).Value = "True" Then
                                nCntr += 1
                            End If
                        End If
                    Next

                Next

                ' With no enabled brand, nCntr is 0 and this gives an empty array rather than an
                ' error.
                ReDim TABLEAU_MARQUES(nCntr - 1)
                TABLEAU_MARQUES.Initialize()

                For Each NoeudPrincipal In xDoc.ChildNodes
                    For Each Ligne In NoeudPrincipal.ChildNodes

                        If Ligne.Name <> "#comment" Then
                            If Ligne.Attributes.Item(0).Value = "True" Then
                                ' XML element names cannot hold spaces, so brand names store them
                                ' as underscores.
                                TABLEAU_MARQUES(nCntrMarques) = Ligne.Name.Replace("_", " ")
                                nCntrMarques += 1
                            End If
                        End If

                    Next

                Next

            End If
            Return "OK"
        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur x921 problème lors du chargemement de la liste des marques utilisés [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine & ex.Message)
            Return "NG"
        End Try
    End Function

    'retourne le nom du fichier le plus récent + son chemin d'accès
    Public Function SearchFileName(ByVal PathName As String, CheminComplet As Boolean) As String
        Dim FichierRetenu As String = Nothing ' Sera rempli avec le chemin d'accès complet au fichier.
        Dim FichierPrecedent As String = Nothing ' Va recevoir le chemin d'accès complet au fichier que l'on vient de trouver.
        Dim FichierLu As String = Nothing 'Va recevoir le chemin d'accès complet au fichier que l'on vient de trouver lorsque cela concerne les autres boucles que la première.
        Dim DateElemLu As Date
        Dim DateFichierPrecedent As Date           'Date du fichier ayant été trouvé en premier par le script dans le dossier.
        Dim DatePlusRecente As Date          'Date placée dans DateFichierPrecedent lorsque le script trouve une autre date ayant été modifiée plus récemment que la première mentionnée.

        ' cpt counts the xml files seen. The first file only seeds DateFichierPrecedent and
        ' FichierPrecedent. The second is compared with the first, and every later one with the
        ' running best in DatePlusRecente.
        Dim cpt As Integer = 0      'Pour s'assurer que le traitement se fait cycliquement sauf pour le premier cycle.

        '----------------------------------TRAITEMENT DE TOUT LES FICHIERS----------------------------------'
        Try
            With New IO.DirectoryInfo(PathName)
                Dim nbFichiers As Integer = .GetFiles("*.xml", SearchOption.TopDirectoryOnly).Count

                '----------------------------------SECTION DU TRAITEMENT DU CAS OU IL NY A QU'UN SEUL FICHIER----------------------------------'
                If nbFichiers = 1 Then

                    For Each fil As IO.FileInfo In .GetFiles("*.xml", SearchOption.TopDirectoryOnly)
                        If fil.Name.Contains(".xml") Then
                            If CheminComplet = True Then
                                FichierRetenu = PathName & fil.Name
                            Else
                                FichierRetenu = fil.Name
                            End If
                        Else

                            If CheminComplet = True Then
                                FichierRetenu = PathName & "Fichier introuvable.txt"
                            Else
                                FichierRetenu = "Fichier introuvable.txt"
                            End If
                        End If
                    Next fil

                    '----------------------------------SECTION DU TRAITEMENT DU CAS OU IL YA + D'UN SEUL FICHIER----------------------------------'
                ElseIf nbFichiers > 1 Then
                    '****************************************************************************************************'  
                    'Ici on ira chercher l'information de chaque fichier contenu dans le dossier parametre dans la variable'
                    'nbFichiers jusqu'à ce que l'on trouve le dernier fichier ayant été modifié en tenant compte de la date'
                    '*****************************************************************************************************' 

                    For Each fil As IO.FileInfo In .GetFiles("*.xml", SearchOption.TopDirectoryOnly)
                        If fil.Name.Contains(".xml") Then
                            cpt += 1
                            If cpt > 1 Then
                                ' Après avoir vérifié que l'on est au moins au deuxième tour dans le cycle, on vérifie cela:
                                DateElemLu = fil.LastWriteTime

                                If CheminComplet = True Then
                                    ' LastWriteTime is compared with its time of day, and the
                                    ' test is a strict greater-than, so only files written at the
                                    ' same instant tie and the one enumerated first keeps the win.
                                    ' For example, A written on day 3, B on day 5 at 09:00 and C
                                    ' on day 5 at 18:00 gives C.
                                    FichierLu = PathName & fil.Name
                                Else
                                    FichierLu = fil.Name
                                End If


                                ' On sait ici qu'il y a au moins 2 fichier, alors, ici on vérifie la date de modification du premier trouvé contre le deuxième,'
                                ' si le deuxième a été modifié après on le déclare comme étant le fichier à utiliser pour les fonctions suivantes,'
                                ' la prochaine vérification ce fera avec le fichier ayant été déclaré comme étant le premier jusqu'à ce que tout '
                                ' les fichiers aient étaient vérifié et seulement le plus récent est sélectionné' 
                                If cpt = 2 Then 'Ici on vérifie si on est dans le premier tour de la boucle

                                    If DateElemLu > DateFichierPrecedent Then
                                        FichierRetenu = FichierLu
                                        DatePlusRecente = DateElemLu
                                    Else
                                        FichierRetenu = FichierPrecedent
                                        DatePlusRecente = DateFichierPrecedent
                                    End If

                                ElseIf cpt > 2 Then 'Ici on vérifie si on est dans les autres tour de la boucle

                                    If DateElemLu > DatePlusRecente Then
                                        DatePlusRecente = DateElemLu
                                        FichierRetenu = FichierLu
                                    End If
                                End If

                            End If
                            ' Ici, nous remplissons ces deux variables pour s'assurer de pouvoir faire la différence lorsque l'on passe la vérification ci-haut.

                            DateFichierPrecedent = fil.LastWriteTime ' La première fois que le prog passera par là, il donnera comme date de modification, la date du premier fichier trouvé.
                            If CheminComplet = True Then FichierPrecedent = PathName & fil.Name Else FichierPrecedent = fil.Name

                        Else

                            If CheminComplet = True Then
                                FichierRetenu = PathName & "Fichier introuvable.txt"
                            Else
                                FichierRetenu = "Fichier introuvable.txt"
                            End If
                        End If

                    Next

                Else 'Aucun fichier n'a été trouvé
                    ' With no xml file, or on any exception below, the result is the folder path
                    ' plus "Fichier introuvable.txt". Callers test it with File.Exists rather than
                    ' checking for Nothing.
                    If CheminComplet = True Then
                        FichierRetenu = PathName & "Fichier introuvable.txt"
                    Else
                        FichierRetenu = "Fichier introuvable.txt"
                    End If
                End If

                Return FichierRetenu
            End With

        Catch
            ' Avec cet ajout, si le futur dossier n'est pas récupérer, le logiciel saura quand même fonctionner et fournissant tout les éléments
            ' nécéssaire pour évité d'avoir une erreur lors du traitement avec le chemin d'accès.
            If CheminComplet = True Then
                FichierRetenu = PathName & "Fichier introuvable.txt"
            Else
                FichierRetenu = "Fichier introuvable.txt"
            End If


            Return FichierRetenu
        End Try
    End Function

    'Cette fonction récupéré l'adresse mac d'une machine via son IP pour les machines ajoutées  à la mains. Utile pour ajouter des machines comme les PC qui ne sont pas SNMP
    Public Function GetMac(ipAddr As String) As String
        Dim macAddr As String = String.Empty

        Try
            If ipAddr.Contains(".") Then
                ' The address bytes are in network order. On a little-endian machine, ToInt32
                ' packs them in the layout SendARP expects for DestIP.
                Dim intIP = BitConverter.ToInt32(IPAddress.Parse(ipAddr).GetAddressBytes(), 0)
                Dim byteArray As Byte() = New Byte(5) {}

                ' The buffer starts as six zero bytes, so any address the call does not fill reads
                ' as zeros.
                SendARP(intIP, 0, byteArray, byteArray.Length)
                ' The result is six hyphen-separated hex pairs, the same form as the
                ' "00-00-00-00-00-00" returned for input without a dot or on an exception.
                Dim macAddrTemp = BitConverter.ToString(byteArray, 0, byteArray.Length)
                macAddr = macAddrTemp
            Else
                macAddr = "00-00-00-00-00-00"
            End If

        Catch ex As Exception
            EventLog1.WriteEntry("- Erreur X023 récupération d'adresse mac à partir d'un ajout manuel d'une machine " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
            macAddr = "00-00-00-00-00-00"
        End Try

        Return macAddr
    End Function

#End Region

#Region "CONNEXIONS"
    'Module de connexion FTP
    Public Class MaConnectionFTP
        Public Shared Function Connexion() As Limilabs.FTP.Client.Ftp
            Dim nom As New Limilabs.FTP.Client.Ftp
            Try
                ' Without an ID file, the client is returned unconnected. Errors are also only
                ' logged and the same object is returned, so callers must check Connected.
                If File.Exists(ModuleService.SearchFileName(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\ID\", True)) Then
                    '=================================================================================
                    ' CONNEXION FTP 
                    '=================================================================================
                    If MonType = "FTP" Then
                        ' MonPort is a string and is converted to Integer implicitly, so a
                        ' non-numeric port throws here.
                        nom.Connect(MonHost, MonPort, False)
                    ElseIf MonType = "TLS" Then
                        nom.Connect(MonHost, MonPort, False)
                        nom.AuthTLS()
                    ElseIf MonType = "SSL" Then
                        nom.ConnectSSL(MonHost, MonPort)
                    End If
                    'VERIF SI ANONYME
                    If MonLogin <> "NULL" And Not IsNothing(MonLogin) And MonPassWord <> "NULL" And Not IsNothing(MonPassWord) Then
                        nom.Login(MonLogin, MonPassWord)
                    Else
                        nom.LoginAnonymous()
                    End If
                    '=================================================================================
                    Return nom
                Else
                    Return nom
                End If

            Catch ex As Exception
                EventLog1.WriteEntry("- Erreur x103 connexion au serveur FTP [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                Return nom
            End Try
        End Function

    End Class

    'Module de connexion SFTP
    Public Class MaConnectionSFTP
        Public Shared Function Connection() As Dart.Ssh.Sftp

            Dim oLicense As New Dart.Ssh.License()
            oLicense.Set("YOUR-DART-LICENSE-KEY")

            Dim nom As New Dart.Ssh.Sftp()
            Try
                ' As with FTP, a missing ID file or any failure returns the Sftp object
                ' unconnected.
                If File.Exists(ModuleService.SearchFileName(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\ID\", True)) Then

                    nom.Connection.RemoteEndPoint.HostNameOrAddress = MonHost
                    ' The implicit string-to-Integer conversion of MonPort throws for a
                    ' non-numeric value.
                    nom.Connection.RemoteEndPoint.Port = MonPort
                    nom.Connect()
                    nom.Authenticate(MonLogin, MonPassWord)
                    Return nom
                Else
                    Return nom
                End If

            Catch ex As Exception
                EventLog1.WriteEntry("- Erreur x105 déconnexion du serveur SFTP [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))
                Return nom
            End Try
        End Function

    End Class

#End Region

End Module
