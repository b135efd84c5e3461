' Scans one IPv4 host of the local subnet per call: it pings the host, reads its MAC, looks up the
' MAC prefix in an XML brand file to get an SNMP OID, version and community, then reads the model
' over SNMP and adds a row to TableauImp unless ListeMarques blocks it. ThreadScanIpManuel and
' ThreadScanIpAuto follow the same path; the manual one also drives the progress bar, marks rows
' found or missing and reports each new machine, while the automatic one adds rows through
' InvokeAjoutNodeAuto. Both expect IpLocale and ChiffreDebutPlageScan/ChiffreFinPlageScan to be
' set, are run once per last octet, and let the call for ChiffreFinPlageScan finish the scan and
' save through EnregistrerListeMachines. Every change to the form goes through Me.Invoke.
Imports SnmpSharpNet
Imports DevComponents.Editors
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Collections.Generic
Imports DevComponents.AdvTree
Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm


    ''' <summary>
    ''' Handles one host address, given by its last octet, and is called once per octet. The UI is
    ''' only touched through Me.Invoke. Any exception is logged, reported and restores the cursor;
    ''' for the last octet, detection is then re-enabled and the list saved as on the normal path.
    ''' </summary>
    Private Sub ThreadScanIpManuel(ByVal DernierOctetIP As Object)

        Try

            Dim DernierOctet As Integer = DernierOctetIP
            Dim PresenceMac As Boolean = False
            Dim MacTemp As String = Nothing
            Dim Ip As String = Nothing
            Dim pingSender As New System.Net.NetworkInformation.Ping()
            Dim Oui As String = Nothing
            Dim CommunauteLecture As String = "public"
            Dim OidModele As String = Nothing
            Dim SnmpType As String = "v2"
            Dim DriverDetection As Boolean = True

            ' The progress bar moves only for a full 1 to 254 scan, and it is passed the current
            ' octet as its value.
            If ChiffreDebutPlageScan = 1 And ChiffreFinPlageScan = 254 Then

                Me.Invoke(New DelegateProgressBar(AddressOf InvokeProgressBar), New Object() {DernierOctet})

            End If

            ' The octet is appended as is, so IpLocale must already hold the first three octets
            ' and the trailing dot; with octet 25 the host is that prefix followed by 25.
            Ip = IpLocale & DernierOctet


            '------- tests sur les drivers disponible ou non -------------------

            Dim Reponse As IPStatus = pingSender.Send(Ip, 300).Status
            ' One ping with a 300 ms timeout decides whether the host is examined at all; any
            ' status other than Success skips straight to the last-octet check below.
            pingSender.Dispose()
            If Reponse = IPStatus.Success Then

                ' The brand file is the path SearchFileName returns for the MARQUES folder; when
                ' no such file exists, a responding host is ignored without any log entry.
                Dim CheminFichierMarques As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", True)

                If File.Exists(CheminFichierMarques) Then

                    Dim xmlDoc As New Xml.XmlDocument
                    xmlDoc.Load(CheminFichierMarques)
                    MacTemp = GetMac(Ip)
                    ' The first 8 characters of the MAC are the key compared with the Mac entries;
                    ' a MAC that is Nothing or shorter than 8 characters raises an exception and
                    ' goes to the Catch.
                    Oui = MacTemp.Substring(0, 8)

                    ' The walk goes from the document's top-level nodes to their children,
                    ' skipping comments and keeping only elements whose first attribute is "True";
                    ' a matching Mac child gives its attributes by position, 0 the OID, 1 the SNMP
                    ' version, 2 the community, so reordering them in the file changes what is
                    ' read.
                    For Each node As Xml.XmlNode In xmlDoc.ChildNodes

                        For Each node2 As Xml.XmlNode In node

                            If Not node2.Name = "#comment" Then

                                If node2.Attributes.Item(0).Value = "True" Then

                                    For Each node3 As Xml.XmlNode In node2.ChildNodes

                                        If node3.LocalName = "Mac" Then

                                            If node3.InnerText = Oui Then

                                                CommunauteLecture = node3.Attributes.Item(2).Value
                                                SnmpType = node3.Attributes.Item(1).Value
                                                OidModele = node3.Attributes.Item(0).Value
                                                PresenceMac = True
                                                Exit For

                                            End If

                                        End If

                                    Next

                                End If

                                ' These two exits stop the walk at the first match, so when the
                                ' same prefix appears under several enabled entries the earliest
                                ' one in the file wins.
                                If PresenceMac Then Exit For

                            End If

                        Next

                        If PresenceMac Then Exit For

                    Next

                    ' In Visual Basic a string compared with Nothing is compared with an empty
                    ' string, so an empty OID attribute also skips the host.
                    If PresenceMac And OidModele <> Nothing Then

                        ' PresenceMac is reused from here on to mean that the host is already
                        ' listed with the same MAC, which makes the SNMP query unnecessary.
                        PresenceMac = False

                        For Each Node As DevComponents.AdvTree.Node In TableauImp.Nodes

                            ' Only the first row with this IP is considered; its date is updated
                            ' in every case and the row is marked through InvokeAffImgValid, which
                            ' the end-of-scan check reads back through the image index.
                            If Node.Cells.GetByColumnName("IPAdresse").Text = Ip Then

                                Me.Invoke(New DelegateAffImgValid(AddressOf InvokeAffImgValid), New Object() {Node})
                                Me.Invoke(New DelegateModifDateNode(AddressOf InvokeModifDateNode), New Object() {Node})

                                If MacTemp = Node.Cells.GetByColumnName("MacAdresse").Text Then

                                    PresenceMac = True

                                Else

                                    PresenceMac = False

                                    ' A row whose MAC changed is removed, and because PresenceMac
                                    ' stays False the host is queried again below and added as a
                                    ' new row.
                                    Me.Invoke(New DelegateDeleteNode(AddressOf InvokeDeleteNode), New Object() {Node})

                                End If

                                Exit For

                            End If

                        Next

                        If Not PresenceMac Then

                            Dim Modele As String = Nothing
                            ' Ver2 is the default, and it is kept when the file's version text is
                            ' none of "v1", "v2" or "v3".
                            Dim VersionSnmp As SnmpSharpNet.SnmpVersion = SnmpVersion.Ver2
                            Dim RequeteOid(0) As String
                            Dim Result As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType)
                            RequeteOid(0) = OidModele

                            Dim snmp As New SimpleSnmp(Ip, CommunauteLecture)
                            ' In this manual scan an invalid hostname or community is only logged
                            ' and the query is still attempted.
                            If Not snmp.Valid Then erreur("- Erreur x024 Invalid hostname/community " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)

                            Select Case SnmpType
                                Case "v2"
                                    VersionSnmp = SnmpVersion.Ver2
                                Case "v1"
                                    VersionSnmp = SnmpVersion.Ver1
                                Case "v3"
                                    VersionSnmp = SnmpVersion.Ver3
                            End Select

                            Result = snmp.Get(VersionSnmp, RequeteOid)

                            If Not Result Is Nothing Then

                                For Each oidValuePair As KeyValuePair(Of Oid, AsnType) In Result

                                    ' Only the first pair of the reply is used, because of the
                                    ' Exit For below.
                                    Modele = oidValuePair.Value.ToString

                                    ' The model is cut at the first separator found, checked in
                                    ' order ';', '/', "version". For example "Laser 500; PS" gives
                                    ' "Laser 500", and "Laser 500/PCL" gives "Laser 500". With
                                    ' "version", the cut is before that word, so "Laser 500
                                    ' version 2" gives "Laser 500".
                                    If Modele.Contains(";") Then

                                        Modele = Modele.Split(";").GetValue(0).ToString.TrimEnd(" ")

                                    ElseIf Modele.Contains("/") Then

                                        Modele = Modele.Split("/").GetValue(0).ToString.TrimEnd(" ")

                                    ElseIf Modele.Contains("version") Then

                                        ' The match on "version" is case-sensitive, so "Laser 500
                                        ' Version 2" is kept whole.
                                        Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")

                                    Else

                                        '  soit c'est trop court, soit c'est trop long, on serre les fesses les yeux fermés et ça passe ou ça casse

                                    End If

                                    Exit For

                                Next

                                ' A row of ListeMarques that is unchecked and whose text occurs in
                                ' the model, compared in upper case, blocks the host; for example
                                ' an unchecked "LASER" row stops "Laser 500" from being added,
                                ' while a checked one lets it through.
                                For Each ListeM As DevComponents.AdvTree.Node In ListeMarques.Nodes

                                    If Not ListeM.Cells(0).Checked And Modele.ToUpper.Contains(ListeM.Cells(0).Text.ToUpper) Then

                                        DriverDetection = False
                                        Exit For

                                    End If

                                Next

                                If DriverDetection Then

                                    ' The new row gets "Null" as its last value, and
                                    ' InvokeMachineFound is told about each row added.
                                    Me.Invoke(New DelegateAjoutNode(AddressOf InvokeAjoutNode), New Object() {Ip, MacTemp, Modele, CommunauteLecture, SnmpType, "Null"})
                                    Me.Invoke(New DelegateMachineFound(AddressOf InvokeMachineFound))

                                End If

                            Else

                                ' When the first request returns Nothing, the same request is sent
                                ' once more and its reply goes through the same cutting and
                                ' filtering; a second Nothing leaves the host unlisted.
                                Result = snmp.Get(VersionSnmp, RequeteOid)

                                If Not Result Is Nothing Then

                                    For Each oidValuePair As KeyValuePair(Of Oid, AsnType) In Result

                                        Modele = oidValuePair.Value.ToString

                                        If Modele.Contains(";") Then

                                            Modele = Modele.Split(";").GetValue(0).ToString.TrimEnd(" ")

                                        ElseIf Modele.Contains("/") Then

                                            Modele = Modele.Split("/").GetValue(0).ToString.TrimEnd(" ")

                                        ElseIf Modele.Contains("version") Then

                                            Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")

                                        Else

                                            '  soit c'est trop court, soit c'est trop long, on serre les fesses les yeux fermés et ça passe ou ça casse

                                        End If

                                        Exit For

                                    Next

                                    For Each ListeM As DevComponents.AdvTree.Node In ListeMarques.Nodes

                                        If Not ListeM.Cells(0).Checked And Modele.ToUpper.Contains(ListeM.Cells(0).Text.ToUpper) Then

                                            DriverDetection = False
                                            Exit For

                                        End If

                                    Next

                                    If DriverDetection Then

                                        Me.Invoke(New DelegateAjoutNode(AddressOf InvokeAjoutNode), New Object() {Ip, MacTemp, Modele, CommunauteLecture, SnmpType, "Null"})
                                        Me.Invoke(New DelegateMachineFound(AddressOf InvokeMachineFound))

                                    End If

                                Else

                                End If

                            End If
                            ' When GetInputState reports pending input, DoEvents lets the form
                            ' process it before this call goes on.
                            If GetInputState() <> 0 Then Application.DoEvents()

                        End If

                    End If

                End If

            End If

            ' The call for the last octet closes the whole scan, so it assumes the other octets
            ' have already been handled; a row finished after it would miss both the marking and
            ' the save.
            If DernierOctet = ChiffreFinPlageScan Then

                For Each Node As DevComponents.AdvTree.Node In TableauImp.Nodes

                    ' A row whose IPAdresse image index is not 1 was not confirmed during this
                    ' scan and is marked with InvokeAffImgCroix.
                    If Node.Cells.GetByColumnName("IPAdresse").Images.ImageIndex <> 1 Then

                        Me.Invoke(New DelegateAffImgCroix(AddressOf InvokeAffImgCroix), New Object() {Node})

                    End If

                Next

                ' The cursor is restored and detection re-enabled before the list is saved, so the
                ' form is usable again even if the save is slow.
                Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
                Me.Invoke(New DelegateEnabledDetection(AddressOf InvokeEnabledDetection))

                EnregistrerListeMachines()


            End If

        Catch ex As Exception

            ' The exception detail goes to the log. Only this fixed text is shown.
            AfficheErreur = "Actualisation de la liste des machines: NG"

            Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), New Object() {AfficheErreur})
            Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
            erreur("- Erreur x024bis actualisation de la liste des machines [" & ex.Message & "] " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            ' The Integer copy is declared inside the Try and cannot be seen here, so the Object
            ' argument is compared instead.
            If DernierOctetIP = ChiffreFinPlageScan Then
                Me.Invoke(New DelegateEnabledDetection(AddressOf InvokeEnabledDetection))
                EnregistrerListeMachines()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Adds a row for a host found by the automatic scan and attaches the ClicDroit2 context menu
    ''' to it.
    ''' </summary>
    Public Sub InvokeAjoutNodeAuto(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal CommunauteX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String)

        Dim index As Integer

        ' Nodes.Add returns the position of the new row, which is used to reach it again; the row
        ' is tagged "Auto", gets an empty fourth value and today's date with no time part.
        index = TableauImp.Nodes.Add(StructureTableauImp(IpX, MacX, ModelX, "", CommunauteX, "Auto", Date.Now.Date, SnmpTypeX, MarqueX))
        TableauImp.Nodes.Item(index).ContextMenu = ClicDroit2

    End Sub

    ''' <summary>
    ''' Follows the same steps as ThreadScanIpManuel, but without the progress bar, the found and
    ''' missing marks, the new-machine report, the cursor or the detection switch.
    ''' </summary>
    Private Sub ThreadScanIpAuto(ByVal DernierOctetIP As Object)

        Try

            Dim DernierOctet As Integer = DernierOctetIP
            Dim PresenceMac As Boolean = False
            Dim MacTemp As String = Nothing
            Dim Ip As String = Nothing
            Dim pingSender As New System.Net.NetworkInformation.Ping()
            Dim Oui As String = Nothing
            Dim CommunauteLecture As String = "public"
            Dim OidModele As String = Nothing
            Dim SnmpType As String = "v2"
            Dim DriverDetection As Boolean = True

            Ip = IpLocale & DernierOctet

            '------- tests sur les drivers disponible ou non -------------------

            Dim Reponse As IPStatus = pingSender.Send(Ip, 300).Status
            pingSender.Dispose()
            If Reponse = IPStatus.Success Then

                Dim CheminFichierMarques As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", True)

                If File.Exists(CheminFichierMarques) Then

                    Dim xmlDoc As New Xml.XmlDocument
                    xmlDoc.Load(CheminFichierMarques)
                    MacTemp = GetMac(Ip)
                    Oui = MacTemp.Substring(0, 8)

                    For Each node As Xml.XmlNode In xmlDoc.ChildNodes

                        For Each node2 As Xml.XmlNode In node

                            If Not node2.Name = "#comment" Then

                                If node2.Attributes.Item(0).Value = "True" Then

                                    For Each node3 As Xml.XmlNode In node2.ChildNodes

                                        If node3.LocalName = "Mac" Then

                                            If node3.InnerText = Oui Then

                                                CommunauteLecture = node3.Attributes.Item(2).Value
                                                SnmpType = node3.Attributes.Item(1).Value
                                                OidModele = node3.Attributes.Item(0).Value
                                                PresenceMac = True
                                                Exit For

                                            End If

                                        End If

                                    Next

                                End If

                                If PresenceMac Then Exit For

                            End If

                        Next

                        If PresenceMac Then Exit For

                    Next

                    If PresenceMac And OidModele <> Nothing Then

                        PresenceMac = False

                        For Each Node As DevComponents.AdvTree.Node In TableauImp.Nodes

                            If Node.Cells.GetByColumnName("IPAdresse").Text = Ip Then

                                ' Only the date is refreshed here; no image is set on the row in
                                ' this scan.
                                Me.Invoke(New DelegateModifDateNode(AddressOf InvokeModifDateNode), New Object() {Node})

                                If MacTemp = Node.Cells.GetByColumnName("MacAdresse").Text Then

                                    PresenceMac = True

                                Else

                                    PresenceMac = False

                                    Me.Invoke(New DelegateDeleteNode(AddressOf InvokeDeleteNode), New Object() {Node})

                                End If

                                Exit For

                            End If

                        Next

                        If Not PresenceMac Then

                            Dim Modele As String = Nothing
                            Dim VersionSnmp As SnmpSharpNet.SnmpVersion = SnmpVersion.Ver2
                            Dim RequeteOid(0) As String
                            Dim Result As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType)
                            RequeteOid(0) = OidModele

                            Dim snmp As New SimpleSnmp(Ip, CommunauteLecture)
                            ' Returning here, the last octet still saves the list first.
                            If Not snmp.Valid Then
                                erreur("- Erreur x025 Invalid hostname/community " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                If DernierOctet = ChiffreFinPlageScan Then EnregistrerListeMachines()
                                Exit Sub
                            End If


                            Select Case SnmpType
                                Case "v2"
                                    VersionSnmp = SnmpVersion.Ver2
                                Case "v1"
                                    VersionSnmp = SnmpVersion.Ver1
                                Case "v3"
                                    VersionSnmp = SnmpVersion.Ver3
                            End Select

                            Result = snmp.Get(VersionSnmp, RequeteOid)


                            If Not Result Is Nothing Then

                                For Each oidValuePair As KeyValuePair(Of Oid, AsnType) In Result

                                    Modele = oidValuePair.Value.ToString

                                    If Modele.Contains(";") Then

                                        Modele = Modele.Split(";").GetValue(0).ToString.TrimEnd(" ")

                                    ElseIf Modele.Contains("/") Then

                                        Modele = Modele.Split("/").GetValue(0).ToString.TrimEnd(" ")

                                    ElseIf Modele.Contains("version") Then

                                        Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")

                                    Else

                                        '  soit c'est trop court, soit c'est trop long, on serre les fesses les yeux fermés et ça passe ou ça casse

                                    End If

                                    Exit For

                                Next

                                For Each ListeM As DevComponents.AdvTree.Node In ListeMarques.Nodes

                                    If Not ListeM.Cells(0).Checked And Modele.ToUpper.Contains(ListeM.Cells(0).Text.ToUpper) Then

                                        DriverDetection = False
                                        Exit For

                                    End If

                                Next

                                If DriverDetection Then

                                    ' Rows are added through InvokeAjoutNodeAuto, so they are
                                    ' tagged "Auto" and get the ClicDroit2 menu, and nothing is
                                    ' reported per machine.
                                    Me.Invoke(New DelegateAjoutNodeAuto(AddressOf InvokeAjoutNodeAuto), New Object() {Ip, MacTemp, Modele, CommunauteLecture, SnmpType, "Null"})

                                End If

                            Else

                                ' Second attempt with the same request when the first one returns
                                ' Nothing, handled exactly like the first reply.
                                Result = snmp.Get(VersionSnmp, RequeteOid)

                                If Not Result Is Nothing Then

                                    For Each oidValuePair As KeyValuePair(Of Oid, AsnType) In Result

                                        Modele = oidValuePair.Value.ToString

                                        If Modele.Contains(";") Then

                                            Modele = Modele.Split(";").GetValue(0).ToString.TrimEnd(" ")

                                        ElseIf Modele.Contains("/") Then

                                            Modele = Modele.Split("/").GetValue(0).ToString.TrimEnd(" ")

                                        ElseIf Modele.Contains("version") Then

                                            Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")

                                        Else

                                            '  soit c'est trop court, soit c'est trop long, on serre les fesses les yeux fermés et ça passe ou ça casse

                                        End If

                                        Exit For

                                    Next

                                    For Each ListeM As DevComponents.AdvTree.Node In ListeMarques.Nodes

                                        If Not ListeM.Cells(0).Checked And Modele.ToUpper.Contains(ListeM.Cells(0).Text.ToUpper) Then

                                            DriverDetection = False
                                            Exit For

                                        End If

                                    Next

                                    If DriverDetection Then

                                        Me.Invoke(New DelegateAjoutNodeAuto(AddressOf InvokeAjoutNodeAuto), New Object() {Ip, MacTemp, Modele, CommunauteLecture, SnmpType, "Null"})

                                    End If

                                Else

                                End If

                            End If

                            ' Pending input is processed here too, once the host has been queried.
                            If GetInputState() <> 0 Then Application.DoEvents()
                        End If

                    End If

                End If

            End If
            ' The last octet only saves the list; rows are not marked and the form's cursor and
            ' detection state are not touched.
            If DernierOctet = ChiffreFinPlageScan Then

                EnregistrerListeMachines()


            End If

        Catch ex As Exception

            ' Any failure in the automatic scan only raises PbSpoolThread: nothing is logged or
            ' shown, and the list is not saved even when the failing call is the last octet.
            PbSpoolThread = True

        End Try

    End Sub


End Class
