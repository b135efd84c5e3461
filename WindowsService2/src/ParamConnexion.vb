Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Net.NetworkInformation

''' <summary>
''' Stores host, port, login, password and type as plain strings. Port is text too, so callers must
''' convert and check it before using it as a number.
''' </summary>
Public Class ParamConnexion
    Public Host As String
    Public Port As String
    Public Login As String
    Public Password As String
    Public Type As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Each xml-prefixed argument is copied unchanged into the field with the same suffix.
    ''' </summary>
    Public Sub New(xmlHost As String, xmlPort As String, xmlLogin As String, xmlPassword As String, xmlType As String)

        Host = xmlHost
        Port = xmlPort
        Login = xmlLogin
        Password = xmlPassword
        Type = xmlType
    End Sub

End Class
