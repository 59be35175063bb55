Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.ComponentModel.Design.Serialization
Imports System.Resources

#Region "Event Definition"


' <summary>
' Delegate for Crypto Error messages.
' </summary>
Public Delegate Sub CryptoErrorEventHandler(ByVal sender As Object, ByVal e As Crypto.CryptoErrorEventArgs)

' <summary>
' Delegate For Crypto Messages
' </summary>
Public Delegate Sub CryptoMsgEventHandler(ByVal sender As Object, ByVal e As Crypto.CryptoMsgEventArgs)


#End Region
