Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Net.NetworkInformation

''' <summary>
''' Holds nine public string fields. Every value, including addresses and the last-contact value,
''' stays as text without parsing or validation.
''' </summary>
Public Class Machines
    Public Ip As String
    Public Mac As String
    Public modele As String
    Public Localisation As String
    Public communaute As String
    Public Methode As String
    Public DernierContact As String
    Public SnmpType As String
    Public Marque As String

    ''' <summary>
    ''' Leaves every field Nothing, so callers assign the fields one by one afterwards.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies each argument, by position, into its matching field. All nine are strings, so two
    ''' swapped arguments still compile and are stored in the wrong fields.
    ''' </summary>
    Public Sub New(IpMachine As String, MacMachine As String, ModeleMachine As String, LocalisationMachine As String, _
            CommunauteMachine As String, MethodeMachine As String, DernierContactMachine As String, _
            SnmpTypeMachine As String, MarqueMachine As String)

        Ip = IpMachine
        Mac = MacMachine
        modele = ModeleMachine
        Localisation = LocalisationMachine
        communaute = CommunauteMachine
        Methode = MethodeMachine
        DernierContact = DernierContactMachine
        SnmpType = SnmpTypeMachine
        Marque = MarqueMachine
    End Sub

End Class
