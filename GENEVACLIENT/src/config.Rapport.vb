' Polls every device listed in the TableauImp tree over SNMP, builds one XML report of their data
' and uploads it. ThreadRecupDonneesMachines checks each device with a ping and its MAC address,
' then looks up its model in the XML model database. It reads the model's OIDs over SNMP and adds
' a Machine element to an ArrayOfMACHINES document, which it saves under temp\<client code>.xml.
' It then hands off on a new thread, either to threadCrypteTransfert, which encrypts the file and
' then starts threadEnvDonnees, or straight to threadEnvDonnees, which uploads the file over SFTP
' or FTP. The string "manuel" travels along this chain: with it, each step reports progress and
' errors through Invoke, and without it only the error log is written. The shared execution flag
' is cleared on each failure path and at the end of the upload, and the last two methods start or
' stop Timer2.
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Net.Mail


Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Thread entry point, so the argument arrives as Object and is turned back into the launch
    ''' mode string. Changes to tree nodes and every message go through Invoke, which runs the
    ''' delegate on the form's thread and waits for it to return before the loop goes on.
    ''' </summary>
    Private Sub ThreadRecupDonneesMachines(ByVal methode As Object)
        Dim LanceParLaVue As String = CStr(methode)

        Try
            ' With no listed machines, no report is built; the Else at the end only clears
            ' execution and restores the cursor on a manual run.
            If TableauImp.Nodes.Count <> 0 Then
                'Formation du nomFichier
                Dim TagModele As String = Nothing
                ' Starting values only: the community, SNMP version and model name are replaced
                ' for each machine from its tree cells and the database.
                Dim Communaute As String = "public"
                Dim VersionSnmp As String = "v2"
                Dim SnmpTypeUse As SnmpSharpNet.SnmpVersion = SnmpSharpNet.SnmpVersion.Ver2
                Dim nbOid As Integer = 0
                Dim indexOid As Integer = 0
                Dim indexResultat As Integer = 0
                Dim ModelMat As String = Nothing
                ' Path of the model database, resolved by SearchFileName in the MIBV5 folder; the
                ' existence check below depends on it.
                Dim NomFichierXml As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MIBV5\", True)
                Dim MacHote As String = Nothing
                ' "NULL" is a sentinel meaning that the model has no alert subtree to walk; it is
                ' reset for each machine before that machine's model is read.
                Dim OidAlerte As String = "NULL"
                Dim AlerteScan As Boolean = True
                Dim nbGetNext As Integer = 0
                Dim IpMachine As String = Nothing

                ' Without the model database file no report is built, saved or sent, and a
                ' manual run ends here.
                If System.IO.File.Exists(NomFichierXml) Then
                    Dim reader As New XmlDocument()
                    reader.Load(NomFichierXml)

                    'création d'un fichier xml
                    Dim doc As New XmlDocument
                    Dim declaration As XmlDeclaration
                    ' The root element gets xsi and xsd namespace attributes, and the iso-8859-1
                    ' declaration goes in front of it; XmlDocument.Save writes the file in the
                    ' encoding that this declaration names.
                    doc.LoadXml("<ArrayOfMACHINES></ArrayOfMACHINES>")
                    doc.DocumentElement.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
                    doc.DocumentElement.SetAttribute("xmlns:xsd", "http://www.w3.org/2001/XMLSchema")
                    declaration = doc.CreateXmlDeclaration("1.0", "iso-8859-1", String.Empty)
                    Dim racine As XmlElement = doc.DocumentElement
                    doc.InsertBefore(declaration, racine)

                    ' The InfosInstallation block is added on manual runs and on the 1st and 15th
                    ' of the month; an automatic run on any other day sends only Machine elements.
                    ' VB converts the string in Day = "1" to a number before comparing.
                    If LanceParLaVue = "manuel" Or Date.Now.Day = "1" Or Date.Now.Day = "15" Then


                        'Logique client
                        Dim nodInstall As XmlElement
                        Dim nod As XmlElement
                        nodInstall = doc.CreateElement("InfosInstallation", String.Empty)
                        nod = doc.CreateElement("ClientName")
                        nod.InnerText = CodeCli.Text
                        nodInstall.AppendChild(nod)
                        ' Appending nodInstall again after each field does not duplicate it:
                        ' AppendChild on a node already in the document moves it, here to the last
                        ' position it already holds.
                        doc.DocumentElement.AppendChild(nodInstall)

                        nod = doc.CreateElement("Site")
                        nod.InnerText = VilleCli.Text
                        nodInstall.AppendChild(nod)
                        doc.DocumentElement.AppendChild(nodInstall)

                        ' Only "0" adds the identifying fields (host name, local IP, user name,
                        ' then mail and each machine's IP); any other value leaves them out of the
                        ' report.
                        If ParamAnonyme = "0" Then

                            'Logique PC
                            nod = doc.CreateElement("PcHostName")
                            nod.InnerText = System.Environment.MachineName
                            nodInstall.AppendChild(nod)
                            doc.DocumentElement.AppendChild(nodInstall)

                            nod = doc.CreateElement("PcIp")
                            nod.InnerText = LocalIpAddress
                            nodInstall.AppendChild(nod)
                            doc.DocumentElement.AppendChild(nodInstall)

                            nod = doc.CreateElement("PcUser")
                            nod.InnerText = System.Environment.UserName
                            nodInstall.AppendChild(nod)
                            doc.DocumentElement.AppendChild(nodInstall)

                        End If
                        'version programe
                        Dim verProg As String = version.Text.Split(":").GetValue(1).ToString.Remove(0, 1) + " (utilisateur, 64 bits)"
                        nod = doc.CreateElement("VersionProgramme")
                        nod.InnerText = verProg
                        nodInstall.AppendChild(nod)
                        doc.DocumentElement.AppendChild(nodInstall)

                        nod = doc.CreateElement("VersionBaseMib")
                        nod.InnerText = VersionMIB.Text.Split(":").GetValue(1).ToString.Remove(0, 1)
                        nodInstall.AppendChild(nod)
                        doc.DocumentElement.AppendChild(nodInstall)

                        nod = doc.CreateElement("Valide")
                        nod.InnerText = ParamCleRegistreDem
                        nodInstall.AppendChild(nod)
                        doc.DocumentElement.AppendChild(nodInstall)

                        If ParamAnonyme = "0" Then
                            If MailClient.Text <> "" Then
                                nod = doc.CreateElement("MailClient")
                                nod.InnerText = MailClient.Text
                                nodInstall.AppendChild(nod)
                                doc.DocumentElement.AppendChild(nodInstall)
                            End If
                        End If

                    End If
                    ' Each listed machine is handled in turn. Any exception inside this loop,
                    ' including one from Ping.Send, skips the save and goes to the outer Catch, so
                    ' nothing is sent.
                    For Each nodeMachine As DevComponents.AdvTree.Node In TableauImp.Nodes

                        OidAlerte = "NULL"

                        Dim pingSender As New System.Net.NetworkInformation.Ping

                        IpMachine = nodeMachine.Cells.GetByColumnName("IPAdresse").Text

                        ' Waits up to 5000 ms for the echo reply. The ping object is disposed at
                        ' once because a new one is created for each machine.
                        Dim Reponse As System.Net.NetworkInformation.IPStatus = pingSender.Send(IpMachine, 5000).Status
                        pingSender.Dispose()
                        If Reponse = System.Net.NetworkInformation.IPStatus.Success Then ' Permet de vérifier que l'hote de destination repond

                            ' The reply proves the host is up, so its node is updated first, even
                            ' if the SNMP query later returns nothing.
                            Invoke(New DelegateModifDateNode(AddressOf InvokeModifDateNode), New Object() {nodeMachine})

                            MacHote = GetMac(IpMachine)

                            ' A MAC address that differs from the stored one starts
                            ' ThreadScanOneIp for this IP and leaves the loop. Machines later in
                            ' the list are not queried on this run, but the document built so far
                            ' is still saved and sent.
                            If MacHote <> nodeMachine.Cells.GetByColumnName("MacAdresse").Text Then

                                'Appelle le nouveau thread
                                Dim T As New Threading.Thread(AddressOf ThreadScanOneIp)
                                T.Start(IpMachine)

                                Exit For

                            Else

                                ' Turns the model text into a database tag name. For example, "AB
                                ' 12/C+" becomes "AB_12C-", and the lookup below searches for the
                                ' element "_AB_12C-". A machine with an empty model is skipped
                                ' without any message or log.
                                TagModele = nodeMachine.Cells.GetByColumnName("Modele").Text.Replace(" ", "_").Replace("+", "-").Replace("/", "")

                                If TagModele <> "" Then
                                    'Si affichage du type de model
                                    Dim nodeList As XmlNodeList = reader.DocumentElement.GetElementsByTagName("_" & TagModele)
                                    ' Attributes are read by position, not by name: 0 gives Type,
                                    ' 1 gives Marque, 2 gives a reference model or "me", and 3
                                    ' gives a replacement model name or "me". The database
                                    ' elements must keep this order.
                                    If nodeList.Count > 0 Then

                                        ' The brand cell is filled from the database only while it
                                        ' still reads "Null"; InvokeModifMarkNode also calls
                                        ' EnregistrerListeMachines after the change.
                                        If nodeMachine.Cells.GetByColumnName("MarqueUse").Text = "Null" Then
                                            Invoke(New DelegateModifMarkNode(AddressOf InvokeModifMarkNode), New Object() {nodeMachine, nodeList.Item(0).Attributes.Item(1).Value})
                                        End If

                                        'Si nom machine
                                        If nodeList.Item(0).Attributes.Item(3).Value <> "me" Then
                                            ModelMat = nodeList.Item(0).Attributes.Item(3).Value
                                        Else
                                            ModelMat = Nothing
                                        End If
                                        'Si modèle de réference avec une référec en commun avec d'autres modèle
                                        If nodeList.Item(0).Attributes.Item(2).Value <> "me" Then
                                            Dim ModeleReference As String = nodeList.Item(0).Attributes.Item(2).Value
                                            nodeList = reader.DocumentElement.GetElementsByTagName(ModeleReference) 'modele de réference

                                            ' A reference that does not exist logs x0122 and skips
                                            ' only this machine.
                                            If nodeList.Count = 0 Then
                                                erreur("- Erreur x0122 référence de modèle inexistante [modèle:" + nodeMachine.Cells.GetByColumnName("Modele").Text + ", modèle de réference:" + ModeleReference + "] " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                                Continue For
                                            End If
                                        End If

                                        nbOid = 0
                                        indexOid = 0
                                        indexResultat = 0

                                        ' nbOid counts the children of every matching element,
                                        ' but the fill loop below reads only the first one. The
                                        ' two agree only when the tag occurs once in the database.
                                        For Each node0 As XmlNode In nodeList
                                            'Scan du schéma (nombre d'ele par paquet et header)
                                            For Each Enfant As XmlNode In node0.ChildNodes
                                                If Enfant.LocalName <> "Alerte" Then
                                                    nbOid = nbOid + 1
                                                End If
                                            Next
                                        Next

                                        'Instanciation du tableau des OID et map:Model 
                                        Dim arrayOid(nbOid - 1) As String
                                        Dim arraySNMPInfos(nbOid - 1) As String

                                        'Vider les tableaux
                                        Array.Clear(arrayOid, 0, nbOid - 1)
                                        Array.Clear(arraySNMPInfos, 0, nbOid - 1)

                                        ' An Alerte child sets the root of the later GetNext walk;
                                        ' if the element has several, the last one read is used.
                                        For Each node0 As XmlNode In nodeList
                                            'Scan du schéma (nombre d'ele par paquet et header)
                                            For Each Enfant As XmlNode In node0.ChildNodes
                                                If Enfant.LocalName = "Alerte" Then
                                                    OidAlerte = Enfant.InnerText
                                                Else
                                                    ' arrayOid holds the OIDs to query, and
                                                    ' arraySNMPInfos holds the output tag at the same
                                                    ' index. The two must stay aligned.
                                                    arrayOid(indexOid) = Enfant.InnerText
                                                    arraySNMPInfos(indexOid) = Enfant.LocalName
                                                    indexOid = indexOid + 1
                                                End If
                                            Next
                                            Exit For
                                        Next

                                        ' Each machine uses the community stored in its own row.
                                        Communaute = nodeMachine.Cells.GetByColumnName("Communaute").Text

                                        'Creation de la connexion SNMP
                                        Dim snmp As SnmpSharpNet.SimpleSnmp = New SnmpSharpNet.SimpleSnmp(IpMachine, Communaute)

                                        ' An invalid host or community leaves the whole method:
                                        ' nothing is saved or sent, even for machines already
                                        ' added to the document, and the upload chain never
                                        ' starts.
                                        If Not snmp.Valid Then
                                            erreur("- Erreur x011 Invalid hostname/community " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                            If LanceParLaVue = "manuel" Then
                                                Invoke(New DelegateCursor(AddressOf InvokeCursor))
                                            End If
                                            execution = False
                                            Exit Sub
                                        End If

                                        VersionSnmp = nodeMachine.Cells.GetByColumnName("SnmpTypeUse").Text

                                        ' An empty or unknown version text falls back to SNMP v2.
                                        Select Case VersionSnmp
                                            Case "v2"
                                                SnmpTypeUse = SnmpSharpNet.SnmpVersion.Ver2
                                            Case "v1"
                                                SnmpTypeUse = SnmpSharpNet.SnmpVersion.Ver1
                                            Case "v3"
                                                SnmpTypeUse = SnmpSharpNet.SnmpVersion.Ver3
                                            Case Else
                                                SnmpTypeUse = SnmpSharpNet.SnmpVersion.Ver2
                                        End Select

                                        'Get the data from specified OIDs
                                        Dim result As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) = snmp.Get(SnmpTypeUse, arrayOid)

                                        'XML
                                        Dim node As XmlElement

                                        ' The Machine element is created only in this branch, so a
                                        ' device with no SNMP answer adds nothing to the report.
                                        If Not result Is Nothing Then

                                            Dim element As XmlElement


                                            '---------------------------------------------- Crée d'une machine
                                            node = doc.CreateElement("Machine", String.Empty)
                                            element = doc.CreateElement("Client")
                                            element.InnerText = CodeCli.Text
                                            node.AppendChild(element)
                                            doc.DocumentElement.AppendChild(node)
                                            element = doc.CreateElement("Ville")
                                            element.InnerText = VilleCli.Text
                                            node.AppendChild(element)
                                            doc.DocumentElement.AppendChild(node)
                                            element = doc.CreateElement("DateDernierContact")
                                            ' Date() drops the time of day, so the H:mm part
                                            ' always reads 0:00. In a custom format, "/" becomes
                                            ' the current culture's date separator.
                                            element.InnerText = DateTime.Now.Date().ToString("dd/MM/yyyy H:mm")
                                            node.AppendChild(element)
                                            doc.DocumentElement.AppendChild(node)
                                            '----------------------------------------------------------------------------------------------

                                            element = doc.CreateElement("Type")
                                            element.InnerText = nodeList.Item(0).Attributes.Item(0).Value
                                            node.AppendChild(element)
                                            doc.DocumentElement.AppendChild(node)

                                            element = doc.CreateElement("Marque")
                                            element.InnerText = nodeList.Item(0).Attributes.Item(1).Value
                                            node.AppendChild(element)
                                            doc.DocumentElement.AppendChild(node)

                                            If ParamAnonyme = "0" Then
                                                element = doc.CreateElement("IpAdresse")
                                                element.InnerText = IpMachine
                                                node.AppendChild(element)
                                                doc.DocumentElement.AppendChild(node)
                                            End If

                                            ' In VB, comparing a String with Nothing treats
                                            ' Nothing as "", so an empty location cell leaves out
                                            ' the Localisation element.
                                            If nodeMachine.Cells.GetByColumnName("Localisation").Text <> Nothing Then
                                                element = doc.CreateElement("Localisation")
                                                element.InnerText = nodeMachine.Cells.GetByColumnName("Localisation").Text
                                                node.AppendChild(element)
                                                doc.DocumentElement.AppendChild(node)
                                            End If

                                            ' Results are matched to tag names by position:
                                            ' indexResultat moves forward once per entry. This
                                            ' relies on the dictionary listing the answers in
                                            ' request order, one per OID. For example, with OIDs
                                            ' {o1, o2} and tags {"Model", "TagA"}, the first value
                                            ' goes to Model and the second to TagA.
                                            For Each key As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In result

                                                ' The database model name replaces the device's
                                                ' answer, but the index still moves forward so that
                                                ' the next values keep their tags.
                                                If arraySNMPInfos(indexResultat) = "Model" AndAlso ModelMat <> Nothing Then
                                                    element = doc.CreateElement("Model")
                                                    element.InnerText = ModelMat
                                                    node.AppendChild(element)
                                                    doc.DocumentElement.AppendChild(node)
                                                    indexResultat = indexResultat + 1
                                                Else
                                                    element = doc.CreateElement(arraySNMPInfos(indexResultat))
                                                    element.InnerText = key.Value.ToString()
                                                    node.AppendChild(element)
                                                    doc.DocumentElement.AppendChild(node)
                                                    indexResultat = indexResultat + 1
                                                End If
                                            Next
                                        Else
                                            'erreur infos
                                            If LanceParLaVue = "manuel" Then
                                                AfficheErreur = "Le modèle [" + nodeMachine.Cells.GetByColumnName("Modele").Text + " (" + IpMachine + ")]  ne retourne aucune valeur."
                                                Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                                            End If
                                            erreur("- Erreur x012 aucune donnée machine pour le modèle [" + nodeMachine.Cells.GetByColumnName("Modele").Text + ", MAC:" + MacHote + ", IP:" + IpMachine + "] " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
                                            'end erreur infos
                                            'Vider les tableaux
                                            Array.Clear(arrayOid, 0, nbOid - 1)
                                            Array.Clear(arraySNMPInfos, 0, nbOid - 1)
                                            Continue For
                                        End If

                                        'ajout des infos alerte
                                        'Vider les tableaux
                                        Array.Clear(arrayOid, 0, nbOid - 1)
                                        Array.Clear(arraySNMPInfos, 0, nbOid - 1)

                                        ' Walks the alert subtree with GetNext until a returned
                                        ' OID falls outside the root. nbGetNext reaches 100 before
                                        ' the 100th request, so at most 99 requests are sent. A
                                        ' Nothing result repeats the same OID until that cap is
                                        ' reached.
                                        If OidAlerte <> "NULL" Then

                                            Dim rootOid As New SnmpSharpNet.Oid(OidAlerte)
                                            Dim nextOid As SnmpSharpNet.Oid = rootOid
                                            nbGetNext = 0
                                            AlerteScan = True
                                            ' For example, with root R: GetNext(R) returns R.1,
                                            ' which is under R, so an Alerte element is added and
                                            ' the next request asks for R.1. When the answer lies
                                            ' outside R, AlerteScan becomes False and the walk
                                            ' stops. The Alerte elements go into the current
                                            ' machine's Machine element.
                                            While (AlerteScan)

                                                nbGetNext = nbGetNext + 1
                                                If nbGetNext >= 100 Then
                                                    Exit While
                                                End If

                                                ' The walk uses the same SNMP version and connection
                                                ' as the Get above.
                                                result = snmp.GetNext(SnmpTypeUse, New String() {nextOid.ToString()})
                                                If result IsNot Nothing Then
                                                    'inside tree repeat evaluation that next oid is part of root oid
                                                    For Each key As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In result
                                                        If rootOid.IsRootOf(key.Key) Then
                                                            ' Add node for OID under current tree
                                                            Dim element As XmlElement
                                                            element = doc.CreateElement("Alerte")
                                                            element.InnerText = key.Value.ToString()
                                                            node.AppendChild(element)
                                                            doc.DocumentElement.AppendChild(node)

                                                            ' Set nextOid to the next OID from result
                                                            nextOid = key.Key
                                                        Else
                                                            AlerteScan = False
                                                        End If
                                                    Next
                                                End If
                                            End While

                                        End If

                                    Else

                                        'pas de modeles 0x0023 

                                        'Recup des données
                                        If LanceParLaVue = "manuel" Then
                                            Dim tThreadEnvoiMIBList As New Threading.Thread(AddressOf ThreadEnvoiListMIB)
                                            tThreadEnvoiMIBList.Start(IpMachine + ";" + nodeMachine.Cells.GetByColumnName("SnmpTypeUse").Text)

                                            AfficheErreur = "Le modèle [" + nodeMachine.Cells.GetByColumnName("Modele").Text + "] n'existe pas dans la base."
                                            Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                                        End If

                                        LogModelManquant("Le modèle [" + nodeMachine.Cells.GetByColumnName("Modele").Text + ", mac:" + MacHote + "] n'existe pas dans la base MIB" + Environment.NewLine)

                                    End If

                                End If
                            End If

                        Else
                            ' A host that does not answer is skipped; only a manual run tells the
                            ' user, and nothing is logged.
                            If LanceParLaVue = "manuel" Then

                                AfficheErreur = "L'hôte de destination " + IpMachine + " ne répond pas."
                                Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})

                            End If

                        End If

                    Next


                    'On sauvegarde le fichier
                    doc.Save(CheminAppData & "\ZalbeTra\Geneva\temp\" & CodeCli.Text & ".xml")
                    ' Only "0" sends the plain file; any other value encrypts it first. Either
                    ' way, the next step runs on its own named thread, and execution stays set
                    ' until that chain ends.
                    If ParamCrypted = "0" Then
                        If LanceParLaVue = "manuel" Then
                            AfficheErreur = "2/3 - Création du fichier: OK"
                            Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                        End If

                        Dim verifThread As New Threading.Thread(AddressOf threadEnvDonnees) With {
                                .Name = "threadEnvDonnees"
                            }
                        verifThread.Start(LanceParLaVue)
                    Else
                        Dim tCrypt As New Threading.Thread(AddressOf threadCrypteTransfert) With {
                                .Name = "threadCrypteTransf"
                            }
                        tCrypt.Start(LanceParLaVue)
                    End If

                Else
                    execution = False
                    If LanceParLaVue = "manuel" Then Invoke(New DelegateCursor(AddressOf InvokeCursor))
                End If
            Else
                execution = False
                If LanceParLaVue = "manuel" Then Invoke(New DelegateCursor(AddressOf InvokeCursor))
            End If
            ' Pumps pending window messages only when GetInputState reports input waiting in the
            ' queue.
            If GetInputState() <> 0 Then
                Application.DoEvents()
            End If

        Catch ex As System.Exception
            execution = False
            If LanceParLaVue = "manuel" Then
                AfficheErreur = "2/3 - Création du fichier: NG"
                Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                Invoke(New DelegateCursor(AddressOf InvokeCursor))
            End If
            erreur("- Erreur x013 récupération des données machines [" + ex.Message + "] " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
        End Try

    End Sub

    ''' <summary>
    ''' Runs through Invoke from the polling thread. It writes the brand from the model database
    ''' into the row and then calls EnregistrerListeMachines.
    ''' </summary>
    Sub InvokeModifMarkNode(ByVal NodeX As DevComponents.AdvTree.Node, ByVal ValeurX As String)

        NodeX.Cells.GetByColumnName("MarqueUse").Text = ValeurX
        EnregistrerListeMachines()

    End Sub

    ''' <summary>
    ''' Encrypts temp\&lt;client code&gt;.xml, passing the client code as the second argument. Only
    ''' the returned string "OK" counts as success and starts the upload thread with the same launch
    ''' mode; any other result or an exception clears execution and reports NG.
    ''' </summary>
    Private Sub threadCrypteTransfert(ByVal methode As Object)
        Dim LanceParLaVue As String = CStr(methode)

        Try
            'on va crypte tout ca...
            If Crypto.EncryptBlocTxT(CheminAppData & "\ZalbeTra\Geneva\temp\" & CodeCli.Text & ".xml", CodeCli.Text) = "OK" Then
                If LanceParLaVue = "manuel" Then
                    AfficheErreur = "2/3 - Création du fichier (crypté): OK"
                    Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                End If
                Dim verifThread As New Threading.Thread(AddressOf threadEnvDonnees) With {
                        .Name = "threadEnvDonnees"
                    }
                verifThread.Start(LanceParLaVue)
            Else
                execution = False
                If LanceParLaVue = "manuel" Then
                    AfficheErreur = "2/3 - Création du fichier (crypté): NG"
                    Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                    Invoke(New DelegateCursor(AddressOf InvokeCursor))
                End If
            End If
        Catch ex As System.Exception
            execution = False
            If LanceParLaVue = "manuel" Then
                AfficheErreur = "2/3 - Création du fichier (crypté): NG"
                Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                Invoke(New DelegateCursor(AddressOf InvokeCursor))
            End If
            ' Unlike the other Catch blocks, this log line does not include the exception message.
            erreur("- Erreur x013bis cryptage du transfert " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
        End Try

    End Sub

    Private Sub threadEnvDonnees(ByVal methode As Object)
        Dim LanceParLaVue As String = CStr(methode)

        Try 'génération du fichier, récupération physique du nom du fichier
            Dim NomFichier As String = Nothing

            ' Takes the first *.xml file that GetFiles returns from the top level of the temp
            ' folder, whatever its name. When the folder holds only the report just saved, that
            ' report is the file sent.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(
         CheminAppData & "\ZalbeTra\Geneva\temp\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")

                NomFichier = foundFile
                Exit For
            Next
            ' With no xml file found, both branches are skipped and the code goes to the common
            ' end, which clears execution without any manual message.
            If NomFichier <> Nothing Then
                If System.IO.File.Exists(NomFichier) Then
                    'Inforrmation fichier
                    Dim myFile As FileInfo
                    myFile = New FileInfo(NomFichier)
                    Dim Envoye As Boolean = False

                    ' "SFTP" sends the file to MACHINES/<name> over SFTP; any other value uses FTP
                    ' and /MACHINES/<name>. Put takes the local path first, while Upload takes the
                    ' remote path first.
                    If MonType = "SFTP" Then

                        Dim OpenConnexion As Dart.Ssh.Sftp = MaConnectionSFTP.Connection
                        ' The Using block disposes the object returned by the connection property
                        ' once the upload or the error log is done.
                        Using OpenConnexion

                            ' Only a running session uploads; otherwise x0141 is logged, Envoye
                            ' stays False and the file remains in the temp folder.
                            If OpenConnexion.State = Dart.Ssh.ConnectionState.Running Then
                                OpenConnexion.Put(NomFichier, "MACHINES/" & myFile.Name)
                                Envoye = True
                                OpenConnexion.Close()
                            Else

                                erreur("- Erreur x0141 connexion sftp impossible " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))

                            End If
                        End Using

                    Else

                        Dim client As Limilabs.FTP.Client.Ftp = MaConnectionFTP.Connexion
                        Using client

                            ' Only a connected client uploads; otherwise x0142 is logged and the
                            ' file is kept, as with SFTP.
                            If client.Connected Then
                                client.Upload("/MACHINES/" + myFile.Name, NomFichier)
                                Envoye = True
                                client.Close()
                            Else

                                erreur("- Erreur x0142 connexion ftp impossible " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss"))

                            End If

                        End Using

                    End If

                    ' The local file is deleted once sent. When the connection was not running,
                    ' only an error was logged and the report is kept for a later attempt.
                    If Envoye Then System.IO.File.Delete(NomFichier)

                    ' The manual status line shows OK or NG depending on Envoye, and the cursor is
                    ' restored in both cases.
                    If LanceParLaVue = "manuel" Then
                        AfficheErreur = "3/3 - Envoi du fichier: " & If(Envoye, "OK ", "NG ")
                        Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                        Invoke(New DelegateCursor(AddressOf InvokeCursor))
                    End If

                    'scan ok
                    EnregistrerListeMachines()
                Else

                    ' The file listed a moment ago no longer exists: this reports NG, logs x014
                    ' and leaves without reaching the common end below.
                    execution = False

                    If LanceParLaVue = "manuel" Then
                        AfficheErreur = "3/3 - Envoi du fichier: NG "
                        Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                        Invoke(New DelegateCursor(AddressOf InvokeCursor))
                    End If
                    erreur("- Erreur x014 fichier xml à envoyer inexistant " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
                    Exit Sub
                End If
            End If
            ' Normal end of the chain: clearing execution here marks the whole poll and send as
            ' finished.
            execution = False
            If GetInputState() <> 0 Then
                Application.DoEvents()
            End If
        Catch ex As System.Exception
            ' Errors raised during the upload, for both SFTP and FTP, are logged here as x015 with
            ' the exception message.
            execution = False
            If LanceParLaVue = "manuel" Then
                AfficheErreur = "Erreur lors de l'envoi des données au serveur"
                Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
                Invoke(New DelegateCursor(AddressOf InvokeCursor))
            End If
            erreur("- Erreur x015 impossible de ce connecter au serveur FTP pour transférer les données [" + ex.Message + "] " + DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
        End Try

    End Sub
    ''' <summary>
    ''' Starts Timer2 with an interval of 90000 ms, which is 90 seconds between ticks.
    ''' </summary>
    Sub InvokeActivTimer2()
        Timer2.Enabled = True
        Timer2.Interval = 90000
        Timer2.Start()
    End Sub

    ''' <summary>
    ''' Stops Timer2 and disables it, so it raises no more ticks until InvokeActivTimer2 starts it
    ''' again.
    ''' </summary>
    Sub InvokeStopTimer2()
        Timer2.Stop()
        Timer2.Enabled = False
    End Sub


End Class
