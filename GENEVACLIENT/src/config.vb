' Part of the config Metro form that declares a proxy tab and its panel, resets the form cursor,
' and decides whether an FTP server's TLS certificate is accepted.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Threading
Imports DevComponents.AdvTree
Imports Microsoft.Win32
Imports Limilabs.FTP
Imports System.Net.Security
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.Net.Mail
Imports SnmpSharpNet
Imports vtfe005
Imports Dart.Ssh


Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Private WithEvents TabProxy As DevComponents.DotNetBar.SuperTabItem

    ''' <summary>
    ''' Switch le curseur actif dans le thread principal
    ''' </summary>
    Public Sub InvokeCursor()
        ' Changing Me.Cursor touches a form control, so calls from worker threads must marshal
        ' onto the UI thread first.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Accepts the server certificate only when SslPolicyErrors is None; a name mismatch, chain
    ''' error or missing certificate sets IsValid to False.
    ''' </summary>
    Private Sub ValidateCertificate(ByVal sender As Object,
                                   ByVal e As Limilabs.FTP.Client.ServerCertificateValidateEventArgs)

        If e.SslPolicyErrors = SslPolicyErrors.None Then
            e.IsValid = True
        Else
            e.IsValid = False
        End If

    End Sub


End Class
