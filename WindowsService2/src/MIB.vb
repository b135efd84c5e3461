Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Net.NetworkInformation

''' <summary>
''' Stores three text values in public fields with no checks, so any of them may be Nothing or
''' empty.
''' </summary>
Public Class MIB
    Public Intitule As String
    Public NumeroMIB As String
    Public Espace As String

    ''' <summary>
    ''' Leaves all three fields Nothing until they are set directly.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(Intitule As String, NumeroMIB As String, Espace As String)

        Me.Intitule = Intitule
        Me.NumeroMIB = NumeroMIB
        Me.Espace = Espace
    End Sub

End Class
