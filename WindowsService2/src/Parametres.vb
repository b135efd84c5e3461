Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Net.NetworkInformation

''' <summary>
''' Holds fourteen settings, each a String with no default value. Readers must parse or compare each
''' value themselves, whatever it represents.
''' </summary>
Public Class Parametres
    Public VilleCli As String
    Public CodeCli As String
    Public IpDebut As String
    Public IpFin As String
    Public CleRegistreDem As String
    ''' <summary>
    ''' The field keeps this exact spelling, so any code that reads or writes it by name must use
    ''' the same spelling.
    ''' </summary>
    Public FirtsStart As String
    Public Mois As String
    Public MailCli As String
    Public AutoScan As String
    Public TransfertCrypted As String
    Public VersionProg As String
    Public VersionMib As String
    Public ModeAnonyme As String
    Public TypeFTP As String

    ''' <summary>
    ''' Leaves every field Nothing until it is assigned.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The parameter order differs from the order the fields are declared in. CleRegistreDemX comes
    ''' first and VilleCliX second, so callers must follow this list, not the field list.
    ''' </summary>
    Public Sub New(CleRegistreDemX As String, VilleCliX As String, MoisX As String, FirtsStartX As String, _
            CodeCliX As String, IpDebutX As String, IpFinX As String, MailCliX As String, _
            AutoScanX As String, TransfertCryptedX As String, VersionProgX As String, _
            VersionMibX As String, ModeAnonymeX As String, TypeFTPX As String)

        CleRegistreDem = CleRegistreDemX
        VilleCli = VilleCliX
        Mois = MoisX
        FirtsStart = FirtsStartX
        CodeCli = CodeCliX
        IpDebut = IpDebutX
        IpFin = IpFinX
        MailCli = MailCliX
        AutoScan = AutoScanX
        TransfertCrypted = TransfertCryptedX
        VersionProg = VersionProgX
        VersionMib = VersionMibX
        ModeAnonyme = ModeAnonymeX
        TypeFTP = TypeFTPX

    End Sub

End Class
